' Maps every document operation of the base provider onto a server job, and adds no fields of its
' own beyond the provider passed to the constructor. Replies come back in one of several ways.
' Many readers test ServerReturnedNull first and fall back to Nothing, 0, -1 or False. Others hand
' the reply text straight to CBool, CInt, Long.Parse or Split. Methods that send a whole document
' call ClearExcessiveDataBeforeToXmlOnClient before ToXmlString. Two create paths unpack combined
' replies through SplitFromResponce and ContentFromXmlString. CreateLinkToDocument and both
' CreateLinkToDNO overloads first make a LoadById round trip and then build a URL from the current
' web server address.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Text
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Document
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DigitalPost
Namespace Model.Providers.WebService

    ''' <summary>
    ''' Web service implementation of the document provider. Each operation builds a
    ''' Provider.Request of named parameters, runs one Job through WebServiceProvider and converts
    ''' the reply. Single documents are read with Model.Document.FromXml, lists with
    ''' GartaNiaObjectList.FromXmlString, and scalars with CBool, CInt or a parse. Parameter keys
    ''' vary in spelling and case between methods, for example "id", "documentId", "documentid" and
    ''' "movedocumentid". A key is the name under which the job receives the value, so renaming one
    ''' changes what reaches that job.
    ''' </summary>
    Public Class Document
        Inherits Model.Providers.Document

#Region " Constructors "

        ''' <summary>
        ''' Every call casts this provider to the web service Provider through WebServiceProvider.
        ''' </summary>
        Public Sub New(provider As Provider)
            ' The base class stores the provider and exposes it as Me.Provider. Every method below
            ' reaches the server through that one object, either through the WebServiceProvider
            ' cast or, for FromXml and CurrentUser, through Me.Provider directly.
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Typed view of the base Provider. CType on a reference type throws InvalidCastException
        ''' when the instance is another provider type, so every method below fails on its first
        ''' call if the class was constructed with one.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' The cast is evaluated on every access and nothing is cached, so a method that
                ' reads WebServiceProvider twice performs two casts of the same instance.
                Return CType(Me.Provider, Provider)
            End Get
        End Property

#End Region

#Region "CopyMove"
        ''' <summary>
        ''' Copies a document to destinationId of destinationNodeType and returns the id read from
        ''' the reply. A null reply, an empty reply and text that Integer.TryParse rejects all
        ''' return 0 instead of throwing.
        ''' </summary>
        Public Overrides Function Copy(documentId As Integer, destinationId As Integer, destinationNodeType As NodeType, cultureName As String, withMerge As Boolean, Optional sourcePath As String = "", Optional newName As String = "", Optional setOffline As Boolean = True, Optional convertToPdf As Boolean = False, Optional emailGroupType As EmailGroupType = EmailGroupType.Undefined) As Integer

            ' Each call builds a fresh request, so no parameters carry over from one job to the
            ' next. Every job-sending method in this class follows that rule.
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("destinationId", destinationId)
            ' destinationNodeType is added as the enum value itself, while emailGroupType further
            ' down is converted with CInt first. How each one is serialized is left to
            ' Parameters.Add.
            request.Parameters.Add("destinationNodeType", destinationNodeType)
            ' The optional strings default to empty and are always added. When the caller omits
            ' them, the job still receives sourcePath and newName keys, but with empty values.
            request.Parameters.Add("sourcePath", sourcePath)
            request.Parameters.Add("newName", newName)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("withMerge", withMerge)
            request.Parameters.Add("setOffline", setOffline)
            request.Parameters.Add("convertToPdf", convertToPdf)
            ' The default EmailGroupType.Undefined is not treated specially. It is converted and
            ' sent like any other member, so the job decides what Undefined means.
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))

            ' The reply is tested with ServerReturnedNull before its text is read. Only the
            ' non-null branch reaches ToString and the parse.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebServiceCopy, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                ' result starts at 0, which is also the value Integer.TryParse leaves on failure.
                ' Both failure paths therefore agree with the null-reply branch above.
                Dim result As Integer = 0
                ' The reply text is read once into xmlString and reused for both the empty test
                ' and the parse, so ToString runs only once.
                Dim xmlString = response.ToString()
                ' TryParse uses NumberStyles.Integer with the current culture. " 42 " gives 42,
                ' while "42.0" or "abc" fails and the method returns 0.
                If String.IsNullOrEmpty(xmlString) OrElse Not Integer.TryParse(xmlString, result) Then
                    Return 0
                Else
                    Return result
                End If
            End If
        End Function

        ''' <summary>
        ''' Unlike Copy, this reads the reply with CInt, so a non-numeric reply throws
        ''' InvalidCastException rather than giving 0. CInt on text rounds half to even, so "6.5"
        ''' gives 6 and "7.5" gives 8.
        ''' </summary>
        Public Overrides Function CopyTemplate(documentId As Integer, destinationId As Integer, destinationNodeType As NodeType, newName As String) As Integer

            ' This request sends only four keys. documentId, destinationId, destinationNodeType
            ' and newName are spelled the same as in Copy, so both jobs receive matching names for
            ' the values they share.
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("destinationId", destinationId)
            request.Parameters.Add("destinationNodeType", destinationNodeType)
            request.Parameters.Add("newName", newName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebServiceCopyTemplate, request)
            If response.ServerReturnedNull Then
                ' The null branch returns 0 before CInt is reached, so only a non-null reply can
                ' throw here.
                Return 0
            Else
                ' A reply of "128" returns 128. An empty reply throws InvalidCastException,
                ' because CInt has no fallback and this method has no TryParse.
                Return CInt(response.ToString())
            End If
        End Function

#End Region

#Region "EmptyRecycleBin"
        ''' <summary>
        ''' Sends a request with no parameters at all, and the result is the Boolean read from the
        ''' reply text.
        ''' </summary>
        Public Overrides Function EmptyRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean

            Dim request As New Provider.Request
            ' EmptyTemplateRecycleBin below follows the same shape, an empty request and a CBool
            ' reply, but runs its own job.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.EmptyRecycleBinDoc, request)
            ' CBool on a string accepts "True" or "False" in any case, and numeric text, where 0
            ' is False and any other number True. Other text, including an empty string, throws
            ' InvalidCastException. Every CBool(response.ToString) in this class follows this
            ' rule.
            Return CBool(response.ToString)

        End Function

        ''' <summary>
        ''' Sends the user and document ids to the concurrent empty-recycle-bin job. Only the
        ''' Boolean reply is read.
        ''' </summary>
        Public Overrides Function EmptyRecycleBin(userId As Integer, documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("userId", userId)
            request.Parameters.Add("documentId", documentId)

            ' This is the concurrent variant of the job. GetPathListOnEmptyRecycleBin sends the
            ' same userId and documentId keys to a different job and reads its reply the same way.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.EmptyRecycleBinDocConcurrently, request)
            Return CBool(response.ToString)

        End Function

        ''' <summary>
        ''' Sends exactly the same two keys as the concurrent EmptyRecycleBin but runs the path-list
        ''' job. The only value read back is the Boolean reply, converted with the CBool rule
        ''' described above.
        ''' </summary>
        Public Overrides Function GetPathListOnEmptyRecycleBin(userId As Integer, documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("userId", userId)
            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetPathListForEmptyRecycleBinDocConcurrently, request)
            Return CBool(response.ToString)

        End Function

        ''' <summary>
        ''' Template counterpart of the parameterless EmptyRecycleBin. It sends the same empty
        ''' request, reads the reply with CBool the same way, and differs only in the Job value.
        ''' </summary>
        Public Overrides Function EmptyTemplateRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean

            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.EmptyTemplateRecycleBinDoc, request)
            Return CBool(response.ToString)

        End Function
#End Region

#Region "RestoreDocument"
        ''' <summary>
        ''' Always sends parentId and parentType, even at their defaults of 0 and
        ''' NodeType.Undefined. RestoreFromAutomaticDiscardingRecycleBin leaves them out instead.
        ''' </summary>
        Public Overrides Function RestoreDocument(documentId As Integer, Optional parentId As Integer = 0,
                                Optional parentType As NodeType = NodeType.Undefined) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("parentId", parentId)
            ' parentType is added as the enum itself. RestoreFromAutomaticDiscardingRecycleBin
            ' converts it with CInt instead, so the two restore jobs may receive different
            ' representations of the same node type.
            request.Parameters.Add("parentType", parentType)
            Return CBool(WebServiceProvider.Execute(Job.WebServiceRestoreDocument, request).ToString)
        End Function
#End Region

#Region "Save"
        ''' <summary>
        ''' Sends the whole document as XML along with the save flags and returns the integer reply.
        ''' A null reply returns Nothing, which is 0 for an Integer. Any other non-numeric reply
        ''' makes CInt throw.
        ''' </summary>
        Public Overrides Function Save(ByRef document As Model.Document,
                                       isPartSave As Boolean, isTaxonomySave As Boolean, isKeywordSave As Boolean,
                                       discardAnotherUserChanges As Boolean,
                                       Optional docsOpenSave As Boolean = False,
                                       Optional skipCheckOut As Boolean = False,
                                       Optional logAction As Boolean = True,
                                       Optional userId As Integer = Integer.MinValue,
                                       Optional runOnDocumentUpdatedWorkflow As Boolean = True,
                                       Optional logActionDocumentWasCreatedFromTemplate As Boolean = False,
                                       Optional isDailyMailSave As Boolean = False,
                                       Optional copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile = Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy,
                                       Optional callerSource As CallerSource = CallerSource.General) As Integer

            Dim request As New Provider.Request

            ' Must run before ToXmlString below; otherwise the data it clears is still written
            ' into the request. It acts on the caller's document object.
            document.ClearExcessiveDataBeforeToXmlOnClient()

            ' ToXmlString captures the document as it stands after clearing. The request holds
            ' that text, so later changes to the document object cannot reach the job through this
            ' request.
            request.Parameters.Add("document", document.ToXmlString)
            ' The part, taxonomy and keyword flags are separate keys and all three are always
            ' sent, even when every one is False.
            request.Parameters.Add("isPartSave", isPartSave)
            request.Parameters.Add("isTaxonomySave", isTaxonomySave)
            request.Parameters.Add("isKeywordSave", isKeywordSave)
            ' discardAnotherUserChanges has no default. Every caller must choose it, and its value
            ' is forwarded unchanged.
            request.Parameters.Add("discardAnotherUserChanges", discardAnotherUserChanges)
            request.Parameters.Add("docsOpenSave", docsOpenSave)
            request.Parameters.Add("skipCheckOut", skipCheckOut)
            request.Parameters.Add("logAction", logAction)
            ' When no user is given, Integer.MinValue is sent as it is.
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("runOnDocumentUpdatedWorkflow", runOnDocumentUpdatedWorkflow)
            request.Parameters.Add("logActionDocumentWasCreatedFromTemplate", logActionDocumentWasCreatedFromTemplate)
            request.Parameters.Add("isDailyMailSave", isDailyMailSave)
            ' copyPartsToParentFile is added as the enum itself, not through CInt, with NoCopy as
            ' the default when the caller omits it.
            request.Parameters.Add("copyPartsToParentFile", copyPartsToParentFile)
            ' EmailSubject is sent under its own key, "emailTemplateSubject", beside the document
            ' XML. CreateTemplate does the same.
            request.Parameters.Add("emailTemplateSubject", document.EmailSubject)
            ' callerSource is sent as the decimal text of its enum value. SaveStatus does the
            ' same, while ChangeStatus and ChangeDocumentType add the Integer itself.
            request.Parameters.Add("callerSource", CInt(callerSource).ToString())

            ' The Job value alone selects the server operation. The keys added above must be
            ' exactly the names that job reads, including their case.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerCacheDocumentSave, request)
            If response.ServerReturnedNull Then
                ' Returning Nothing from an Integer function yields 0, so a null reply and a reply
                ' of "0" look identical to the caller.
                Return Nothing
            Else
                ' CInt turns a reply of "3051" into 3051. Non-numeric text throws
                ' InvalidCastException before result is assigned, and nothing here catches it.
                Dim result As Integer = CInt(response.ToString)
                Return result
            End If
        End Function

        ''' <summary>
        ''' The reply is not read. The same holds for every Sub in this class that only calls
        ''' Execute.
        ''' </summary>
        Public Overrides Sub UpdateMRU(userId As Integer, recordId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("recordId", recordId)

            ' The reply is discarded, so any error reporting for this call must come from Execute
            ' itself.
            WebServiceProvider.Execute(Job.ServerCacheMRUUpdate, request)

        End Sub

        ''' <summary>
        ''' Sends only the document id. MarkDocumentAsViewedByUser below adds a userId key and uses
        ''' a different job.
        ''' </summary>
        Public Overrides Sub MarkDocumentAsViewed(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            WebServiceProvider.Execute(Job.ServerCacheMarkDocumentAsViewed, request)

        End Sub

        ''' <summary>
        ''' Uses the same documentId key as MarkDocumentAsViewed plus an explicit userId, sent to
        ''' its own job. The reply is ignored.
        ''' </summary>
        Public Overrides Sub MarkDocumentAsViewedByUser(documentId As Integer, userId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("userId", userId)

            WebServiceProvider.Execute(Job.ServerCacheMarkDocumentAsViewedByUser, request)

        End Sub

#End Region

#Region "GetSearch"
        ''' <summary>
        ''' Returns the text of the reply's first child node, so the reply must start with its
        ''' element. When ChildNodes(0) is an XML declaration or a comment, TryCast gives Nothing
        ''' and InnerText throws NullReferenceException. Malformed XML makes LoadXml throw
        ''' XmlException.
        ''' </summary>
        Private Function ContentFromXmlString(xml As String) As String
            Dim xmlDoc As New Xml.XmlDocument
            ' LoadXml parses the whole reply in memory. For an image reply, the Base64 text is
            ' held both as the reply string and inside the DOM while this runs.
            xmlDoc.LoadXml(xml)
            ' ChildNodes(0) is the first top-level node. For a reply of <r>abc</r> that is the r
            ' element, and the method returns "abc".
            Dim xmlServerReturnElement As System.Xml.XmlElement = TryCast(xmlDoc.ChildNodes(0), System.Xml.XmlElement)
            ' InnerText joins the text of every descendant, so <r><a>x</a><b>y</b></r> gives "xy"
            ' rather than the text of one child only.
            Return xmlServerReturnElement.InnerText
        End Function
        ''' <summary>
        ''' Returns the content as the bytes of the element's text, re-encoded. GetDocumentImage
        ''' instead Base64-decodes the same kind of reply.
        ''' </summary>
        Public Overrides Function GetDocumentContent(documentId As Integer) As Byte()

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            ' The reply wraps the content in a single element, which ContentFromXmlString unpacks
            ' before any encoding happens.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentContent, request)

            If response.ServerReturnedNull Then
                ' A null reply returns Nothing, not an empty array, so callers must test the
                ' result before reading its Length.
                Return Nothing
            Else
                Dim content As String = ContentFromXmlString(response.ToString())
                ' Encoding.Default depends on the runtime that loads this .NET Standard library:
                ' UTF-8 on .NET Core and later, the system ANSI code page on .NET Framework. The
                ' same text can therefore give different bytes, and characters a code page cannot
                ' hold are replaced.
                Dim em As Encoding = Encoding.Default
                ' The array is sized by GetByteCount, so GetBytes fills it exactly. Empty content
                ' gives an upper bound of -1, which is an empty array. For example, "abc" in UTF-8
                ' gives 3 bytes with bounds 0 to 2, while "é" gives 2 bytes in UTF-8 and 1 in a
                ' Western code page.
                Dim inArr(em.GetByteCount(content) - 1) As Byte
                ' Encodes content from index 0 for its full Length into inArr at offset 0. The
                ' returned count is not read, because it equals the array length that GetByteCount
                ' chose.
                em.GetBytes(content, 0, content.Length, inArr, 0)

                Return inArr
            End If

        End Function

        ''' <summary>
        ''' The element text is Base64, and System.Convert.FromBase64String throws FormatException if it is
        ''' not. Every 4 Base64 characters give 3 bytes, minus one for each trailing '='.
        ''' </summary>
        Public Overrides Function GetDocumentImage(ImageName As String) As Byte()
            Dim request As New Provider.Request

            ' The key is "imageName" in lower camel case, although the parameter is named
            ' ImageName.
            request.Parameters.Add("imageName", ImageName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentImage, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim content As String = ContentFromXmlString(response.ToString())
                ' For example "AQID" decodes to the three bytes 1, 2 and 3, and "AQI=" to the two
                ' bytes 1 and 2.
                Dim imgBytes As Byte() = System.Convert.FromBase64String(content)
                Return imgBytes
            End If

        End Function

        ''' <summary>
        ''' Returns the raw reply text, or Nothing on a null reply, without parsing.
        ''' </summary>
        Public Overrides Function GetSearchDataById(ByVal documentId As Integer, logAction As Boolean) As String

            Dim request As New Provider.Request

            ' The id goes under "id" here, whereas GetSearchDataCompleteById sends "documentId".
            ' Each key must match what its own job reads.
            request.Parameters.Add("id", documentId)
            ' logAction has no default in this signature, so every caller chooses it, and it is
            ' always forwarded.
            request.Parameters.Add("logAction", logAction)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SearchRetriveGetDocument, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If

        End Function

        ''' <summary>
        ''' pathesDelimiter is forwarded as given, and the returned string is not split here.
        ''' </summary>
        Public Overrides Function GetDocumentImageDataPath(ByVal documentId As Integer, pathesDelimiter As String) As String

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            ' The delimiter is added without any check, so whatever the caller passes is forwarded
            ' as is.
            request.Parameters.Add("pathesDelimiter", pathesDelimiter)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SearchRetriveGetDocumentImageDataPath, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If

        End Function

        ''' <summary>
        ''' Returns the raw reply text like GetSearchDataById, but uses the "documentId" key, has no
        ''' logAction flag and runs its own job.
        ''' </summary>
        Public Overrides Function GetSearchDataCompleteById(ByVal documentId As Integer) As String

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetSearchDataCompleteById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function


        ''' <summary>
        ''' The reply is read as one document through FromXml, just as in LoadDocumentByNumber
        ''' below. loadAlways defaults to False but is always sent.
        ''' </summary>
        Public Overrides Function LoadDocumentsByNumber(number As String, Optional loadAlways As Boolean = False) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("number", number)
            request.Parameters.Add("loadAlways", loadAlways)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentsByNumber, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXml gets Me.Provider together with the reply as an XmlElement from
                ' ToXmlElement. Every single-document loader in this class uses this same pairing.
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' userId is added as text here, while most methods add it as an Integer.
        ''' </summary>
        Public Overrides Function LoadDocumentByNumber(number As String, loadAlways As Boolean, userId As Integer) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("number", number)
            request.Parameters.Add("loadAlways", loadAlways)
            request.Parameters.Add("userId", userId.ToString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentByNumber, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' All optional flags default to False and are always sent, so the job receives every key
        ''' even when the caller passes none.
        ''' </summary>
        Public Overrides Function LoadById(documentId As Integer, isLoadParts As Boolean,
                                           Optional logViewProperties As Boolean = False,
                                           Optional logViewContent As Boolean = False,
                                           Optional loadAllProperties As Boolean = False,
                                           Optional loadMailList As Boolean = False,
                                           Optional loadKeyWords As Boolean = False,
                                           Optional loadConversations As Boolean = False) As Model.Document

            Dim request As New Provider.Request

            ' The key is "id", which LoadByIdWithSearchData, ShowDraftVersion and most Show
            ' methods share. ShowSpecificVersion uses "documentId" instead.
            request.Parameters.Add("id", documentId)
            request.Parameters.Add("isLoadParts", isLoadParts)
            request.Parameters.Add("logViewProperties", logViewProperties)
            request.Parameters.Add("logViewContent", logViewContent)
            request.Parameters.Add("loadAllProperties", loadAllProperties)
            request.Parameters.Add("loadMailList", loadMailList)
            request.Parameters.Add("loadKeyWords", loadKeyWords)
            request.Parameters.Add("loadConversations", loadConversations)

            ' CreateLinkToDocument and both CreateLinkToDNO overloads call this method with
            ' isLoadParts False and every default. Each link they build therefore costs one round
            ' trip to this job first.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function


        ''' <summary>
        ''' Sends only the id. The search data comes from the choice of job, since no flag in the
        ''' request asks for it.
        ''' </summary>
        Public Overrides Function LoadByIdWithSearchData(documentId As Integer) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByIdWithSearchData, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function


        Public Overrides Function LoadWordDocuments(documentStoreId As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("documentStoreId", documentStoreId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadWordDocuments, request)
            ' A null reply returns Nothing, not an empty list. Every list loader in this class
            ' does the same, so callers must test for Nothing before iterating.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim result As New GartaNiaObjectList(Of Model.Document)
                ' FromXmlString is given Me.Provider.Document rather than the provider itself,
                ' unlike FromXml. Every document-list loader in this class passes that same
                ' argument.
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends documentVersionId and errorMessage to the HTML-version job and ignores the reply.
        ''' SavedPdf below sends the same two keys to the PDF-version job.
        ''' </summary>
        Public Overrides Sub SavedHtml(documentVersionId As Integer, errorMessage As String)

            Dim request As New Provider.Request

            request.Parameters.Add("documentVersionId", documentVersionId)
            request.Parameters.Add("errorMessage", errorMessage)

            WebServiceProvider.Execute(Job.SaveDocumentHtmlVersion, request)

        End Sub

        ''' <summary>
        ''' Mirrors SavedHtml. The request is identical, and only the Job value differs.
        ''' </summary>
        Public Overrides Sub SavedPdf(documentVersionId As Integer, errorMessage As String)

            Dim request As New Provider.Request

            request.Parameters.Add("documentVersionId", documentVersionId)
            request.Parameters.Add("errorMessage", errorMessage)

            WebServiceProvider.Execute(Job.SaveDocumentPdfVersion, request)

        End Sub

#End Region

#Region "CheckOut"

        ''' <summary>
        ''' Returns the checked-out document built from the reply, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function CheckOut(documentId As Integer, userId As Integer, checkOutPath As String, cultureName As String,
                                           entryData As String, homeDirectoryPath As String) As Model.Document

            Dim request As New Provider.Request

            ' The document id goes under "id". cultureName, entryData and homeDirectoryPath are
            ' forwarded exactly as given.
            request.Parameters.Add("id", documentId)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("entryData", entryData)
            request.Parameters.Add("homeDirectoryPath", homeDirectoryPath)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DoCheckOut, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends the id, userId and checkOutPath to one job. SaveCheckOutPath below sends the same
        ''' id and checkOutPath keys to a separate job, without userId.
        ''' </summary>
        Public Overrides Sub SaveCheckOutInfo(documentId As Integer, userId As Integer, checkOutPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("checkOutPath", checkOutPath)

            WebServiceProvider.Execute(Job.SaveCheckOutInfo, request)

        End Sub

        ''' <summary>
        ''' Only the id and the path are sent, and the reply is ignored.
        ''' </summary>
        Public Overrides Sub SaveCheckOutPath(documentId As Integer, checkOutPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("checkOutPath", checkOutPath)

            WebServiceProvider.Execute(Job.SaveCheckOutPath, request)

        End Sub

        ''' <summary>
        ''' Sends the id and the silent flag. The flag's key is "IsSilentUndoCheckOut" with a
        ''' capital I, unlike the camel-case parameter name.
        ''' </summary>
        Public Overrides Sub UndoCheckOut(documentId As Integer, document As Model.Document, Optional isSilentUndoCheckOut As Boolean = False)
            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("IsSilentUndoCheckOut", isSilentUndoCheckOut)

            WebServiceProvider.Execute(Job.UndoCheckOut, request)
        End Sub
#End Region

#Region "Delete"
        ''' <summary>
        ''' Returns CBool of the reply with no null check. Delete_Permanently, RestoreDocument and
        ''' IsNativeDocument do the same.
        ''' </summary>
        Public Overrides Function Delete(documentId As Integer, Optional logAction As Boolean = True) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            ' logAction defaults to True, so a plain Delete(id) sends True under the "logAction"
            ' key.
            request.Parameters.Add("logAction", logAction)

            Return CBool(WebServiceProvider.Execute(Job.DeleteDocument, request).ToString)

        End Function

        ''' <summary>
        ''' Uses the same "id" and "logAction" keys as Delete, sent to the permanent-delete job, and
        ''' returns the CBool of the reply.
        ''' </summary>
        Public Overrides Function Delete_Permanently(documentId As Integer, ByRef pathListForMove As GartaNiaObjectList(Of String), Optional logAction As Boolean = True) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("logAction", logAction)

            Return CBool(WebServiceProvider.Execute(Job.DeletePermanentlyDocument, request).ToString)

        End Function
#End Region

#Region "CheckIn"

        ''' <summary>
        ''' Check-in whose reply packs the resulting id and feedback text as "id|messages".
        ''' </summary>
        Public Overloads Overrides Function CheckIn(documentVersion As Model.DocumentVersion, documentId As Integer, comment As String, actionType As ActionType,
                                           keepDocumentCheckedOut As Boolean, cultureName As String, logActionId As Enums.DocumentVersionLogAction,
                                           docsOpen As Boolean, userId As Integer, logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType, setlastEditedDate As Boolean,
                                           pathToThumbnail As String, setCurrentPublished As Boolean, lastEditedDate As Date, publishedDate As Date,
                                           skipChangingLastEditedPublished As Boolean, newStatusId As Integer, homeDirectoryPath As String,
                                           ByRef feedBackMessages As String, Optional contentPath As String = "", Optional isSilentCheckin As Boolean = False,
                                           Optional ByRef prev_pathToThumbnail As String = "") As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("comment", comment)
            ' actionType and logActionId are converted with CInt, so the job receives their
            ' numeric values, while userId and newStatusId are already plain Integers.
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("keepDocumentCheckedOut", keepDocumentCheckedOut)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("logActionId", CInt(logActionId))
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("setCurrentPublished", setCurrentPublished)
            ' lastEditedDate and publishedDate are added as Date values, not formatted text, so
            ' any formatting is left to Parameters.Add.
            request.Parameters.Add("lastEditedDate", lastEditedDate)
            request.Parameters.Add("publishedDate", publishedDate)
            request.Parameters.Add("newStatusId", newStatusId)
            request.Parameters.Add("homeDirectoryPath", homeDirectoryPath)
            ' contentPath is left out of the request when empty, so the job receives no such key
            ' rather than an empty value.
            If Not String.IsNullOrEmpty(contentPath) Then
                request.Parameters.Add("contentPath", contentPath)
            End If
            ' isSilentCheckin defaults to False and, unlike contentPath, is always sent.
            request.Parameters.Add("isSilentCheckin", isSilentCheckin)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerDoCheckIn, request)
            ' A null reply returns -1 and clears feedBackMessages.
            If response.ServerReturnedNull Then
                feedBackMessages = String.Empty
                Return -1
            Else
                ' Split keeps every part, but only the first two are read. "57|Saved" gives 57 and
                ' "Saved". "57|a|b" gives 57 and "a", dropping "b". "57" gives 57 and an empty
                ' message.
                Dim results As String() = response.ToString().Split(CChar("|"))
                ' Split always returns at least one element. An empty reply gives results(0) = "",
                ' so the id stays -1 and the message becomes String.Empty.
                Dim idResultString = If(results.Length > 0, results(0), String.Empty)
                Dim idResult As Integer = -1
                ' An empty id part keeps -1, so "|warning" returns -1. A non-empty part that does
                ' not parse returns 0, because Integer.TryParse sets its output to 0 on failure.
                ' So "x|warning" returns 0, not -1.
                If Not String.IsNullOrEmpty(idResultString) Then
                    Integer.TryParse(idResultString, idResult)
                End If

                ' feedBackMessages is assigned on every non-null path, so the caller's incoming
                ' value does not survive a non-null reply.
                feedBackMessages = If(results.Length > 1, results(1), String.Empty)

                Return idResult
            End If

        End Function

        ''' <summary>
        ''' This overload returns the job's integer reply directly rather than unpacking an
        ''' "id|messages" string, and it reports no feedback text.
        ''' </summary>
        Public Overloads Overrides Function CheckIn(documentVersion As Model.DocumentVersion, documentId As Integer, comment As String, actionType As ActionType,
                                           keepDocumentCheckedOut As Boolean, checkOutPath As String, cultureName As String, logActionId As Enums.DocumentVersionLogAction,
                                           updateMRU As Boolean, skipMerge As Boolean, resizeImage As Boolean,
                                           Optional contentPath As String = "",
                                           Optional implementMSOPproperties As Boolean = False) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("keepDocumentCheckedOut", keepDocumentCheckedOut)
            request.Parameters.Add("checkOutPath", checkOutPath)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("logActionId", CInt(logActionId))
            request.Parameters.Add("updateMRU", updateMRU)
            request.Parameters.Add("skipMerge", skipMerge)
            request.Parameters.Add("resizeImage", resizeImage)
            ' As in the other CheckIn overload, an empty contentPath is left out of the request
            ' rather than sent blank.
            If Not String.IsNullOrEmpty(contentPath) Then
                request.Parameters.Add("contentPath", contentPath)
            End If
            ' implementMSOPproperties defaults to False and is always sent under a key spelled
            ' like the parameter.
            request.Parameters.Add("implementMSOPproperties", implementMSOPproperties)

            ' This uses Job.CheckInDocument, a different job from the ServerDoCheckIn used by the
            ' other overload, so the two overloads do not reach the same server operation.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckInDocument, request)
            If response.ServerReturnedNull Then
                ' Nothing converts to 0 here, whereas the other CheckIn overload returns -1 on a
                ' null reply. Callers of the two overloads therefore test different sentinel
                ' values.
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Sends the same "id", userId and numeric logActionId keys as the first CheckIn. The null
        ''' reply becomes 0 through Return Nothing, and any other reply is read with CInt.
        ''' </summary>
        Public Overrides Function PublishByUser(documentId As Integer, userId As Integer, logActionId As Enums.DocumentVersionLogAction) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("logActionId", CInt(logActionId))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.PublishDocumentByUser, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If

        End Function
#End Region

#Region "ShowVersion - additional functions"

        ''' <summary>
        ''' Sends the id and updateRecentlyUsed, then builds a document from the reply, or returns
        ''' Nothing on a null reply.
        ''' </summary>
        Public Overrides Function ShowDraftVersion(documentId As Integer, updateRecentlyUsed As Boolean) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("updateRecentlyUsed", updateRecentlyUsed)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowDraft, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function
#End Region

#Region "ShowVersion"
        ''' <summary>
        ''' This is the only method here that runs its job on a cloned provider rather than directly
        ''' on WebServiceProvider. pathType is sent as its numeric value.
        ''' </summary>
        Public Overrides Function ShowActiveVersion(documentId As Integer, updateRecentlyUsed As Boolean, pathType As Model.Document.PathType) As Model.Document
            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("updateRecentlyUsed", updateRecentlyUsed)
            request.Parameters.Add("pathType", CInt(pathType))

            ' Clone may return Nothing, in which case the job runs on the shared provider.
            Dim cloneProvider As Provider = WebServiceProvider.Clone
            If cloneProvider Is Nothing Then
                cloneProvider = WebServiceProvider
            End If

            ' Try/Finally ties disposal to every exit. A normal return, a null reply and an
            ' exception from Execute or FromXml all pass through Finally.
            Try
                Dim response As Provider.Response = cloneProvider.Execute(Job.ShowActive, request)

                If response.ServerReturnedNull Then
                    Return Nothing
                Else
                    ' FromXml receives Me.Provider, not cloneProvider, so the returned document is
                    ' built against the provider held by this class.
                    Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
                End If
            Finally
                If cloneProvider IsNot Nothing Then
                    cloneProvider.Dispose()
                End If
                cloneProvider = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Sends documentId and destinationPath and ignores the reply. CopyLatestVersion below
        ''' sends the same two keys to a different job.
        ''' </summary>
        Public Overrides Sub CopyActiveVersion(documentId As Integer, destinationPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("destinationPath", destinationPath)

            WebServiceProvider.Execute(Job.CopyActiveVersion, request)

        End Sub

        ''' <summary>
        ''' Same request as CopyActiveVersion. Only the Job value differs.
        ''' </summary>
        Public Overrides Sub CopyLatestVersion(documentId As Integer, destinationPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("destinationPath", destinationPath)

            WebServiceProvider.Execute(Job.CopyLatestVersion, request)

        End Sub

        ''' <summary>
        ''' Sends the id under "id" to the read-only show job and builds the result with FromXml
        ''' from the reply element.
        ''' </summary>
        Public Overrides Function CopyActiveVersionToReadOnly(documentId As Integer) As Model.Document

            Dim request As New Provider.Request
            request.Parameters.Add("id", documentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowActiveReadOnly, request)

            Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)

        End Function

        ''' <summary>
        ''' PDF variant of the active-version view. It sends only the id and updateRecentlyUsed,
        ''' without pathType and without a cloned provider.
        ''' </summary>
        Public Overrides Function ShowActiveVersionAsPdf(documentId As Integer, updateRecentlyUsed As Boolean) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("updateRecentlyUsed", updateRecentlyUsed)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowActiveAsPdf, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends the same two keys as ShowActiveVersionAsPdf, but to the TIF job, and reads the
        ''' reply the same way.
        ''' </summary>
        Public Overrides Function ShowActiveVersionAsTif(documentId As Integer, updateRecentlyUsed As Boolean) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("updateRecentlyUsed", updateRecentlyUsed)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerCacheShowDocumentActiveAsTif, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' The key here is "documentId" rather than "id", and versionId selects the version.
        ''' logAction and ignoreNamingTags default to False and are always sent.
        ''' </summary>
        Public Overrides Function ShowSpecificVersion(documentId As Integer, versionId As Integer, Optional logAction As Boolean = False, Optional ignoreNamingTags As Boolean = False) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("versionId", versionId)
            request.Parameters.Add("logAction", logAction)
            request.Parameters.Add("ignoreNamingTags", ignoreNamingTags)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowSpecificVersion, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If

        End Function

#End Region

#Region "CreateDocument"

        ''' <summary>
        ''' Creates a document from an uploaded file. Unlike the other create methods, its reply
        ''' carries both the document XML and feedback text, which SplitFromResponce separates.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedFile(ByRef document As Model.Document, uploadFileName As String,
                                createDocumentPrerequisites As Enums.CreateDocumentPrerequisites, cultureName As String,
                                createType As Enums.CreateDocumentType,
                                importToMailList As Boolean, ownCreatedDate As Boolean,
                                customVersionMinor As Integer, customVersionMajor As Integer,
                                resizeImage As Boolean, ByRef feedBackMessages As String,
                                copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile,
                                notUpdateMRU As Boolean, notDeleteSourceFile As Boolean) As Model.Document

            Dim request As New Provider.Request
            ' Clearing has to precede ToXmlString, as in Save. The same order is kept in every
            ' create method that clears.
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("uploadFileName", uploadFileName)
            ' createType and createDocumentPrerequisites are sent as numbers through CInt, while
            ' copyPartsToParentFile further down is added as the enum.
            request.Parameters.Add("createType", CInt(createType))
            request.Parameters.Add("createDocumentPrerequisites", CInt(createDocumentPrerequisites))
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("importToMailList", importToMailList)
            request.Parameters.Add("ownCreatedDate", ownCreatedDate)
            request.Parameters.Add("customVersionMinor", customVersionMinor)
            request.Parameters.Add("customVersionMajor", customVersionMajor)
            request.Parameters.Add("resizeImage", resizeImage)
            request.Parameters.Add("copyPartsToParentFile", copyPartsToParentFile)
            request.Parameters.Add("notUpdateMRU", notUpdateMRU)
            request.Parameters.Add("notDeleteSourceFile", notDeleteSourceFile)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDocumentFromUploadFileServer, request)
            ' doc starts as Nothing, so a reply that SplitFromResponce cannot read makes this
            ' method return Nothing.
            Dim doc As Model.Document = Nothing
            If response.ServerReturnedNull Then
                ' A null reply returns before SplitFromResponce runs, so on this path
                ' feedBackMessages keeps whatever the caller passed in, which may be Nothing.
                Return Nothing
            Else
                ' After this call feedBackMessages is never Nothing, whatever the reply held.
                SplitFromResponce(WebServiceProvider, response.ToString(), doc, feedBackMessages)
                ' doc was filled through the ByRef argument. It is Nothing when the reply had no
                ' usable document part or could not be read.
                Return doc
            End If
        End Function

        ''' <summary>
        ''' Creates a document from an uploaded mail attachment. key, starttWF and resizeImage are
        ''' forwarded unchanged, and the result comes from FromXml, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedInOutlookFile(document As Model.Document, uploadFileName As String, key As String, cultureName As String, starttWF As Boolean, resizeImage As Boolean, copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile) As Model.Document

            Dim request As New Provider.Request
            ' Clearing changes the caller's document even though it is passed ByVal. ByVal copies
            ' only the reference, so the object itself is shared.
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("uploadFileName", uploadFileName)
            ' key is forwarded as opaque text. This class never builds, checks or reads it.
            request.Parameters.Add("key", key)
            request.Parameters.Add("cultureName", cultureName)
            ' starttWF keeps its spelling as the key, so the job receives exactly "starttWF".
            request.Parameters.Add("starttWF", starttWF)
            request.Parameters.Add("resizeImage", resizeImage)
            request.Parameters.Add("copyPartsToParentFile", copyPartsToParentFile)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentImportCreateFromEmailAttachment, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' keepCheckedOut, createDocumentType and description are forwarded unchanged after the
        ''' document is cleared and serialized.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedOfficeFile(document As Model.Document, uploadFileName As String, key As String, cultureName As String, starttWF As Boolean,
                                copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile, keepCheckedOut As Boolean,
                                createDocumentType As Enums.CreateDocumentType, description As String) As Model.Document
            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("uploadFileName", uploadFileName)
            request.Parameters.Add("key", key)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("starttWF", starttWF)
            request.Parameters.Add("copyPartsToParentFile", copyPartsToParentFile)
            request.Parameters.Add("keepCheckedOut", keepCheckedOut)
            ' createDocumentType is added as the enum here, whereas CreateDocumentFromUploadedFile
            ' converts its createType with CInt.
            request.Parameters.Add("createDocumentType", createDocumentType)
            request.Parameters.Add("description", description)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentImportCreateFromOfficeFile, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends only the cleared document XML and cultureName, and reads one document from the
        ''' reply. The ByRef document has its contents cleared, but the reference itself is not
        ''' reassigned.
        ''' </summary>
        Public Overrides Function CreateExternalDocumentLink(ByRef document As Model.Document, cultureName As String) As Model.Document

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("cultureName", cultureName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateExternalDocumentLink, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' address, emailAddress and phone are added through the overload that also takes the
        ''' provider. The remaining values are sent as they are given.
        ''' </summary>
        Public Overrides Function CreateDocumentFromTemplate(document As Model.Document, address As Model.Users.Address, emailAddress As Model.Users.EmailAddress, phone As Model.Users.Phone, recordId As Integer,
                                 tableId As TableId, cultureName As String, userTemplate As String, copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile) As Model.Document

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("address", address, Me.Provider)
            request.Parameters.Add("emailAddress", emailAddress, Me.Provider)
            request.Parameters.Add("phone", phone, Me.Provider)
            ' The "TableId" and "RecordId" keys start with a capital letter, unlike most keys
            ' here. tableId is added as the enum.
            request.Parameters.Add("TableId", tableId)
            request.Parameters.Add("RecordId", recordId)
            request.Parameters.Add("cultureName", cultureName)
            ' userTemplate is plain text forwarded as given.
            request.Parameters.Add("userTemplate", userTemplate)
            request.Parameters.Add("copyPartsToParentFile", copyPartsToParentFile)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDocumentFromTemplateServer, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' This serializes the document without calling ClearExcessiveDataBeforeToXmlOnClient
        ''' first, so the XML carries the document exactly as the caller holds it.
        ''' </summary>
        Public Overrides Function CreateDecisionDocumentFromTemplate(document As Model.Document, agendaItemId As Integer) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("agendaItemId", agendaItemId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDecisionDocumentFromTemplate, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Same as CreateDecisionDocumentFromTemplate plus homeDirectoryPathToDocument. Here too
        ''' ToXmlString runs with no clearing step before it.
        ''' </summary>
        Public Overrides Function CreateDecisionDocumentFromFile(homeDirectoryPathToDocument As String, document As Model.Document, agendaItemId As Integer) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("homeDirectoryPathToDocument", homeDirectoryPathToDocument)
            request.Parameters.Add("agendaItemId", agendaItemId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDecisionDocumentFromFile, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends the document XML without clearing it, together with cultureName and notUpdateMRU,
        ''' and reads one document from the reply.
        ''' </summary>
        Public Overrides Function CreateDocumentRegistration(document As Model.Document, cultureName As String, notUpdateMRU As Boolean) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("notUpdateMRU", notUpdateMRU)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDocumentRegistration, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' realHomeDirectory is the current user's when one is logged in and an empty string
        ''' otherwise, and the key is always sent. The same pattern recurs in LoadRelatedTemplates,
        ''' LoadByTitle, PreviewDistributionDocument and the thumbnail and preview methods.
        ''' </summary>
        Public Overrides Function CreateDocumentFromTemplateReference(document As Model.Document, cultureName As String) As Model.Document

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("cultureName", cultureName)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateDocumentFromTemplateReference, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Returns the template document built from the reply, or Nothing on a null reply.
        ''' createType is sent as a number.
        ''' </summary>
        Public Overrides Function CreateTemplate(ByRef document As Model.Document, destinationFileName As String, createType As Enums.CreateDocumentType) As Model.Document

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("destinationFileName", destinationFileName)
            request.Parameters.Add("createType", CInt(createType))
            request.Parameters.Add("emailTemplateSubject", document.EmailSubject)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateTemplateFromFileServer, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends the cleared document XML with uploadFileName, a numeric createType, cultureName
        ''' and comment, and reads one document from the reply.
        ''' </summary>
        Public Overrides Function CreateDocumentCreatedInOffline(document As Model.Document, uploadFileName As String, cultureName As String,
                                                                 createType As Enums.CreateDocumentType, comment As String) As Model.Document

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("uploadFileName", uploadFileName)
            request.Parameters.Add("createType", CInt(createType))
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("comment", comment)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentCreateCreatedInOffline, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function
#End Region

#Region "InUse"
        ''' <summary>
        ''' A null reply counts as not in use and returns False. The template-usage checks below
        ''' follow the same rule.
        ''' </summary>
        Public Overrides Function InUse(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebServiceDocumentInUse, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Same shape as InUse: documentId goes in, a null reply gives False, and any other reply
        ''' is read with CBool, here for the file-type usage job.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInFileTypes(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsTemplateUsedInFileTypes, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Agenda-committee counterpart of IsTemplateUsedInFileTypes, with identical request and
        ''' reply handling.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInAgendaCommittee(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsTemplateUsedInAgendaCommittee, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString)
            End If

        End Function
#End Region

#Region "ListAndExists"

        ''' <summary>
        ''' idList is a single string that this method neither splits nor checks, so its format is
        ''' whatever the job accepts. logViewContent defaults to False and is always sent.
        ''' </summary>
        Public Overrides Function LoadListFromIdList(idList As String, Optional logViewContent As Boolean = False) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("idList", idList)
            request.Parameters.Add("logViewContent", logViewContent)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentListFromIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' fileId is the only key. The reply is parsed as a document list, or the method returns
        ''' Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LoadAllOnlineDocumentsInFile(fileId As Integer) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request

            request.Parameters.Add("fileId", fileId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllOnlineDocumentsInFile, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' Sends the same fileId request as LoadAllOnlineDocumentsInFile, but to the marked-offline
        ''' job, and parses the list the same way.
        ''' </summary>
        Public Overrides Function LoadAllMarkedOfflineInFile(fileId As Integer) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request

            request.Parameters.Add("fileId", fileId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllMarkedOfflineInFile, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function
        ''' <summary>
        ''' A null reply returns Nothing, which is False for a Boolean. ExistsInDocumentStore by
        ''' URL, IsCreatedInDocumentStore, IsUsedInActiveEnvelope and AreUsedInActiveEnvelope follow
        ''' the same rule.
        ''' </summary>
        Public Overrides Function ExistsInDocumentStore(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentExistsInDocumentStore, request)
            If response.ServerReturnedNull Then
                ' Returning Nothing from a Boolean function yields False, which matches the
                ' explicit False that InUse returns.
                Return Nothing
            Else
                Return CBool(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' The keys are "url" and "documentStoreId". The url is forwarded as given, and the reply
        ''' is read like the documentId overload's.
        ''' </summary>
        Public Overrides Function ExistsInDocumentStore(documentStoreId As Integer, url As String) As Boolean
            Dim request As New Provider.Request

            request.Parameters.Add("url", url)
            request.Parameters.Add("documentStoreId", documentStoreId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.DocumentExistsInDocumentStoreUrl, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(response.ToString)
            End If
        End Function
        ''' <summary>
        ''' The reply is split on ';' with no null check. An empty reply gives a one-element array
        ''' holding "", not an empty array. A trailing ';' adds a final empty entry, so "a;b;" gives
        ''' "a", "b" and "".
        ''' </summary>
        Public Overrides Function LoadUserEntryIds() As String()

            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadUserEntryIds, request)

            Return response.ToString.Split(CChar(";"))
        End Function

        ''' <summary>
        ''' parentId is sent under the key "parentId" to Job.LoadFromDocumentListByFileId, and the
        ''' reply is parsed as a document list.
        ''' </summary>
        Public Overrides Function LoadDocumentListByParentId(parentId As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadFromDocumentListByFileId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' A null reply returns Nothing, which is 0 for an Integer. Otherwise CInt reads the reply
        ''' and throws on non-numeric text.
        ''' </summary>
        Public Overrides Function ExistDocumentByEntryId(entryId As String) As Integer

            Dim request As New Provider.Request
            ' entryId is a string key and is not parsed or trimmed here.
            request.Parameters.Add("entryId", entryId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExistDocumentByEntryId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If
        End Function
#End Region

#Region "IsCreatedInDocumentStore"
        ''' <summary>
        ''' Follows ExistsInDocumentStore: documentId goes in, a null reply gives False through
        ''' Nothing, and any other reply is read with CBool.
        ''' </summary>
        Public Overrides Function IsCreatedInDocumentStore(documentId As Integer) As Boolean
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsCreatedInDocumentStore, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(response.ToString)
            End If
        End Function

#End Region

#Region "Move"
        ''' <summary>
        ''' The first three keys are all lower case ("movedocumentid", "movetoid",
        ''' "movetonodetype"). mergeActionType, offlineState and emailGroupType are sent as numbers.
        ''' </summary>
        Public Overrides Sub Move(moveDocumentId As Integer, moveToId As Integer, moveToNodeType As NodeType, mergeActionType As Enums.ActionType, cultureName As String, offlineState As Enums.OfflineState, emailGroupType As Enums.EmailGroupType)

            Dim request As New Provider.Request

            request.Parameters.Add("movedocumentid", moveDocumentId)
            request.Parameters.Add("movetoid", moveToId)
            ' movetonodetype is added as the enum itself, while the other three enums in this
            ' request are converted with CInt.
            request.Parameters.Add("movetonodetype", moveToNodeType)
            request.Parameters.Add("mergeActionType", CInt(mergeActionType))
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("offlineState", CInt(offlineState))
            request.Parameters.Add("emailGroupType", CInt(emailGroupType))

            WebServiceProvider.Execute(Job.WebServiceDocumentMove, request)

        End Sub

        ''' <summary>
        ''' The template id goes under "moveTemplateid", which differs in case from Move's keys.
        ''' </summary>
        Public Overrides Sub MoveTemplate(moveTemplateId As Integer, moveToId As Integer, moveToNodeType As NodeType)

            Dim request As New Provider.Request

            request.Parameters.Add("moveTemplateid", moveTemplateId)
            ' "moveToid" and "moveToNodeType" also differ in case from Move's all-lower-case
            ' "movetoid" and "movetonodetype".
            request.Parameters.Add("moveToid", moveToId)
            ' moveToNodeType is added as the enum, as in Move.
            request.Parameters.Add("moveToNodeType", moveToNodeType)

            WebServiceProvider.Execute(Job.MoveTemplate, request)

        End Sub

#End Region

#Region "Check of delete status"
        ''' <summary>
        ''' A null reply counts as 0 attachments. IsDeleted and IsDeletedMultiple also return 0 on a
        ''' null reply.
        ''' </summary>
        Public Overrides Function GetAttachmentCount(documentId As Integer) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentAttachmentsCount, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                ' A reply of "4" returns 4. Text such as "abc" makes CInt throw
                ' InvalidCastException, which is not caught here.
                Return CInt(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' The result is an Integer exactly as the job sends it, so callers compare numbers rather
        ''' than test a Boolean.
        ''' </summary>
        Public Overrides Function IsDeleted(documentId As Integer) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetIsDocumentDeleted, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(response.ToString)
            End If
        End Function

        ''' <summary>
        ''' idListString carries several ids in one string, and a single Integer comes back for all
        ''' of them together.
        ''' </summary>
        Public Overrides Function IsDeletedMultiple(idListString As String) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("idListString", idListString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetIsDocumentDeletedMultiple, request)
            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(response.ToString)
            End If

        End Function
#End Region

#Region "Checked box"
        Public Overrides Function GetDocumentsByCheckBox(FileNumber As String, CheckBoxName As String) As GartaNiaObjectList(Of Model.Document)
            Dim result As New GartaNiaObjectList(Of Model.Document)


            Dim request As New Provider.Request

            ' Both keys start with a capital letter and match the parameter names FileNumber and
            ' CheckBoxName exactly.
            request.Parameters.Add("FileNumber", FileNumber)
            request.Parameters.Add("CheckBoxName", CheckBoxName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentsByCheckBox, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function


#End Region

#Region "Marked offline"

        ''' <summary>
        ''' Sends the ids as one string under "documentsIds", spelled with an s after "documents",
        ''' and ignores the reply.
        ''' </summary>
        Public Overrides Sub UpdateAllMarkedInLIst(documentsIds As String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentsIds", documentsIds)

            WebServiceProvider.Execute(Job.UpdateAllMarked, request)

        End Sub

#End Region

#Region "Templates"
        ''' <summary>
        ''' Forwards templateFolderId and checkPermissions. The templates are parsed from the reply
        ''' with the same document-list parser.
        ''' </summary>
        Public Overrides Function LoadTemplatesByParentId(templateFolderId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("templateFolderId", templateFolderId)
            request.Parameters.Add("checkPermissions", checkPermissions)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadTemplatesByParentId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The key here is "checkPermission" in the singular, while the neighbouring template
        ''' loaders send "checkPermissions".
        ''' </summary>
        Public Overrides Function LoadReportTemplatesByFileTypeId(fileTypeId As Integer, checkPermission As Boolean) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("fileTypeId", fileTypeId)
            request.Parameters.Add("checkPermission", checkPermission)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadReportTemplatesByFileTypeId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Uses the same keys as LoadReportTemplatesByFileTypeId, except for the plural
        ''' "checkPermissions".
        ''' </summary>
        Public Overrides Function LoadRelatedTemplatesByFileTypeId(fileTypeId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("fileTypeId", fileTypeId)
            request.Parameters.Add("checkPermissions", checkPermissions)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadRelatedTemplatesByFileTypeId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' parentType is added as the enum, not through CInt, and realHomeDirectory is filled as in
        ''' CreateDocumentFromTemplateReference.
        ''' </summary>
        Public Overrides Function LoadRelatedTemplates(parentId As Integer, parentType As NodeType, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("loadOnlyDocx", loadOnlyDocx)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadRelatedTemplates, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The request is empty, and every related template the job returns is parsed into one
        ''' list.
        ''' </summary>
        Public Overrides Function LoadAllRelatedTemplates() As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllRelatedTemplates, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        Public Overrides Function LoadFavouriteTemplates(parentId As Integer, parentType As NodeType) As GartaNiaDictionary(Of Model.Document, Model.Document.TemplateLoadType)

            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            ' parentType is added as the enum itself.
            request.Parameters.Add("parentType", parentType)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadFavouriteTemplates, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return New GartaNiaDictionary(Of Model.Document, Model.Document.TemplateLoadType)
            End If
        End Function

        ''' <summary>
        ''' searchFor and extensionFilterString are forwarded as given, and nodeType is added as the
        ''' enum. templateOnly and loadOnlyDocx are always sent.
        ''' </summary>
        Public Overrides Function LoadByTitle(searchFor As String, templateOnly As Boolean, loadOnlyDocx As Boolean,
                        extensionFilterString As String,
                        nodeId As Integer, nodeType As NodeType) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("searchFor", searchFor)
            request.Parameters.Add("templateOnly", templateOnly)
            request.Parameters.Add("loadOnlyDocx", loadOnlyDocx)
            request.Parameters.Add("extensionFilterString", extensionFilterString)
            request.Parameters.Add("nodeId", nodeId)
            request.Parameters.Add("nodeType", nodeType)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadTemplateByTitle, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim templateList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "PDF version"
        ''' <summary>
        ''' HDPath and DSContentPath are added only when non-empty. Their keys begin with a
        ''' lower-case letter: "hDPath" and "dSContentPath".
        ''' </summary>
        Public Overrides Function SavePDFForVersion(documentId As Integer, HDPath As String, DSContentPath As String) As String

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            If Not String.IsNullOrEmpty(HDPath) Then
                request.Parameters.Add("hDPath", HDPath)
            End If
            If Not String.IsNullOrEmpty(DSContentPath) Then
                request.Parameters.Add("dSContentPath", DSContentPath)
            End If
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerCacheSavePDFForVersion, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Unlike SavePDFForVersion, hDPath is always added here, whether or not it is empty.
        ''' </summary>
        Public Overrides Function GetPDFForVersion(documentId As Integer, HDPath As String) As String

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("hDPath", HDPath)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerCacheGetPDFForVersion, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Sends documentId only and returns the reply text raw, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function GetPDFForVersionDSPath(documentId As Integer) As String
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ServerCacheGetPDFForVersionDSPath, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Reads the reply with CBool and has no ServerReturnedNull branch, like Delete.
        ''' </summary>
        Public Overrides Function IsConvertedToPdf(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Return CBool(WebServiceProvider.Execute(Job.IsConvertedToPdf, request).ToString)

        End Function
#End Region

#Region "Archive To Zip"
        ''' <summary>
        ''' documentListId must not be Nothing, because ToXmlString is called on it directly.
        ''' </summary>
        Public Overrides Function ArchiveToZip(documentListId As GartaNiaObjectList(Of Model.DocumentKey), destinationFileName As String) As String

            Dim request As New Provider.Request
            ' The key list is serialized here with ToXmlString, so the job receives XML text
            ' rather than an object.
            request.Parameters.Add("documentListId", documentListId.ToXmlString)
            request.Parameters.Add("destinationFileName", destinationFileName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ArchiveToZip, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function
#End Region

#Region "ConvertToOffice2007"
        ''' <summary>
        ''' Clears and then serializes the document, sends the target path, and returns the raw
        ''' reply text, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function ConvertToOffice2007(document As Model.Document, pathToConvertedDocument As String) As String
            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()

            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("pathToConvertedDocument", pathToConvertedDocument)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ConvertToOffice2007, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function
#End Region

#Region "LoadDocumentsByParent"
        ''' <summary>
        ''' parentType is sent as a number, and startLastEditedDate as a Date.
        ''' </summary>
        Public Overrides Function LoadDocumentsByParent(parentId As Integer, parentType As NodeType, selectOnlyConvertibleToOffice2007 As Boolean, startLastEditedDate As Date) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("selectOnlyConvertibleToOffice2007", selectOnlyConvertibleToOffice2007)
            request.Parameters.Add("startLastEditedDate", startLastEditedDate)

            ' The job is Job.LoadDocumentsForUpdate, so this Job value is what links the method to
            ' its server operation.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentsForUpdate, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

        ''' <summary>
        ''' documentCount is forwarded as given, and parentType is sent as a number.
        ''' </summary>
        Public Overrides Function LoadNativeDocumentsByParent(parentId As Integer, parentType As NodeType, documentCount As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("documentCount", documentCount)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadNativeDocuments, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Sends an empty request, and the deleted native documents come back as one list XML.
        ''' </summary>
        Public Overrides Function LoadDeletedNativeDocuments() As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDeletedNativeDocuments, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Sends an empty request to the deleted-agenda-items job, and the reply is parsed into
        ''' documents like every other list here.
        ''' </summary>
        Public Overrides Function LoadDeletedAgendaItems() As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDeletedAgendaItems, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

#End Region

#Region "LoadStreamDocumentsByParent"

        ''' <summary>
        ''' The reply format is "count|listXml". The list is parsed from everything after the first
        ''' '|' and the count from everything before it, so the XML may itself contain '|'. For
        ''' example, "25|&lt;list/&gt;" sets documentCountFromStartRow to 25.
        ''' </summary>
        Public Overrides Function LoadStreamDocumentsByParent(parentId As Integer, parentType As NodeType, numberOfEntries As Integer, startRowDocumntId As Integer, ByRef documentCountFromStartRow As Integer,
                                                              Optional fileFolderId As Integer = 0) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            ' parentType is added as the enum here, whereas LoadDocumentsByParent sends it through
            ' CInt.
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("numberOfEntries", numberOfEntries)
            request.Parameters.Add("startRowDocumntId", startRowDocumntId)
            ' fileFolderId defaults to 0 and is always sent.
            request.Parameters.Add("fileFolderId", fileFolderId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadStreamDocumentsByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                ' The list is built first, and documentCountFromStartRow is assigned only after
                ' that parse succeeds.
                Dim result As GartaNiaObjectList(Of Model.Document) = GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString.Substring(response.ToString.IndexOf("|"c) + 1))
                ' The reply must contain a '|'. Without one, IndexOf gives -1, Substring(0) passes
                ' the whole reply to the list parser, and Remove(-1) then throws
                ' ArgumentOutOfRangeException. Integer.Parse throws FormatException when the count
                ' part is not numeric.
                documentCountFromStartRow = Integer.Parse(response.ToString.Remove(response.ToString.IndexOf("|"c)))
                Return result
            End If

        End Function

#End Region

#Region "LoadDocumentListWebPartDocumentsByParent "
        ''' <summary>
        ''' orderBy and sortOrder are sent as numbers, and the remaining flags as they are passed.
        ''' </summary>
        Public Overrides Function LoadDocumentListWebPartDocumentsByParent(parentId As Integer, parentType As NodeType, loadDocumentContent As Boolean,
                numberOfEntries As Integer, startRowDocumentId As Integer, orderBy As GartaNia.Fundamentals.Model.Web.DocumentListWebPartOrderBy, ByRef documentCountFromStartRow As Integer, publishedDocumentsOnly As Boolean, includeFileSubNodesDocuments As Boolean, sortOrder As GartaNia.Fundamentals.Model.Web.DocumentListWebPartSortOrder) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            ' parentType is added as the enum, while orderBy and sortOrder below are sent as
            ' numbers.
            request.Parameters.Add("parentType", parentType)
            request.Parameters.Add("loadDocumentContent", loadDocumentContent)
            request.Parameters.Add("numberOfEntries", numberOfEntries)
            ' The key is spelled "startRowDocumentId" here, while LoadStreamDocumentsByParent
            ' sends "startRowDocumntId". Each key must match what its own job reads.
            request.Parameters.Add("startRowDocumentId", startRowDocumentId)
            request.Parameters.Add("documentCountFromStartRow", documentCountFromStartRow)
            request.Parameters.Add("orderBy", CInt(orderBy))
            request.Parameters.Add("sortOrder", CInt(sortOrder))
            request.Parameters.Add("publishedDocumentsOnly", publishedDocumentsOnly)
            request.Parameters.Add("includeFileSubNodesDocuments", includeFileSubNodesDocuments)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentListWebPartDocumentsByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

        Public Overrides Function LoadCheckedOutFromWebClient(userId As Integer, ByRef TotalCheckedOutDocumentsCount As Integer) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            ' userId is the only key, and the reply is parsed as a document list.
            request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadCheckedOutFromWebClient, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' The key starts with a capital letter: "WebCommentAttachmentId".
        ''' </summary>
        Public Overrides Function LoadByWebCommentAttachmentId(webCommentAttachmentId As Integer) As Model.Document
            Dim request As New Provider.Request
            request.Parameters.Add("WebCommentAttachmentId", webCommentAttachmentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByWebCommentAttachmentId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' oneDriveIds is a single string forwarded unchanged, and the matching documents come back
        ''' as list XML.
        ''' </summary>
        Public Overrides Function LoadByOneDriveIds(oneDriveIds As String) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("oneDriveIds", oneDriveIds)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByOneDriveIds, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

        ''' <summary>
        ''' documentIds is one string and loadDocumentContent a flag. Both are always sent.
        ''' </summary>
        Public Overrides Function LoadDocumentListByDocumentIds(documentIds As String, loadDocumentContent As Boolean) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("loadDocumentContent", loadDocumentContent)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentListByDocumentIds, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "SaveExtension"
        ''' <summary>
        ''' Returns CBool of the reply with no null check.
        ''' </summary>
        Public Overrides Function SaveExtension(documentId As Integer, newExtension As String, logAction As Boolean) As Boolean
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            ' newExtension is forwarded as given. No dot is added or stripped here.
            request.Parameters.Add("newExtension", newExtension)
            request.Parameters.Add("logAction", logAction)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentExtension, request)

            Return CBool(response.ToString)
        End Function
#End Region

#Region "SaveStatus"
        ''' <summary>
        ''' Returns CBool of the reply, with no null check.
        ''' </summary>
        Public Overrides Function SaveStatus(documentId As Integer, newStatus As Integer, changedOnDocumentFlow As Boolean, Optional callerSource As CallerSource = CallerSource.General) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("newStatus", newStatus)
            request.Parameters.Add("changedOnDocumentFlow", changedOnDocumentFlow)
            request.Parameters.Add("callerSource", CInt(callerSource).ToString())

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentStatus, request)

            Return CBool(response.ToString)
        End Function

#End Region

#Region "VerifyPhraseMergeOptions"

        ''' <summary>
        ''' phraseMergeOptions must not be Nothing, because its properties are read directly.
        ''' PhrasePostAlias is sent as "PhraseMergePostAlias", and PhraseCustomFieldValueString as
        ''' "PhraseMergeCustomFieldValueString".
        ''' </summary>
        Public Overrides Function VerifyPhraseMergeOptions(documentId As Integer, phraseMergeOptions As Model.PhraseMergeOptions) As Model.Document
            Dim request As New Provider.Request

            ' The keys here start with a capital letter, beginning with "DocumentId", unlike the
            ' "documentId" used elsewhere in this class.
            request.Parameters.Add("DocumentId", documentId)
            ' PhraseMergeType is added with the type its property has, and no CInt is applied.
            request.Parameters.Add("PhraseMergeType", phraseMergeOptions.PhraseMergeType)
            request.Parameters.Add("PhraseMergeCustomFieldId", phraseMergeOptions.PhraseMergeCustomFieldId)
            request.Parameters.Add("PhraseMergePostAlias", phraseMergeOptions.PhrasePostAlias)
            request.Parameters.Add("PhraseMergeCustomFieldValueString", phraseMergeOptions.PhraseCustomFieldValueString)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.VerifyPhraseMergeOptions, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

#End Region

#Region "CopyThumbnailsAndPreviewsToHomeDirectory"
        ''' <summary>
        ''' Sends the document id and the current user's home directory, which is empty without a
        ''' user, and returns CBool of the reply with no null check.
        ''' </summary>
        Public Overrides Function CopyThumbnailsAndPreviewsToHomeDirectory(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CopyThumbnailsAndPreviewsToHomeDirectory, request)

            Return CBool(response.ToString)
        End Function
#End Region

#Region "CopyThumbnailsToHomeDirectory"
        ''' <summary>
        ''' Sends the same request as CopyThumbnailsAndPreviewsToHomeDirectory, documentId plus the
        ''' user's home directory or an empty string, but runs the thumbnails-only job.
        ''' </summary>
        Public Overrides Function CopyThumbnailsToHomeDirectory(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CopyThumbnailsToHomeDirectory, request)

            Return CBool(response.ToString)
        End Function
#End Region

#Region " CopyPreviewsToHomeDirectory "
        ''' <summary>
        ''' Previews-only variant with the same request and the same CBool reading of the reply.
        ''' </summary>
        Public Overrides Function CopyPreviewsToHomeDirectory(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CopyPreviewsToHomeDirectory, request)

            Return CBool(response.ToString)
        End Function
#End Region

#Region "DeleteThumbnailsFromHomeDirectory"
        ''' <summary>
        ''' Sends the same two keys as the copy methods to the delete job and ignores the reply.
        ''' </summary>
        Public Overrides Sub DeleteThumbnailsFromHomeDirectory(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            WebServiceProvider.Execute(Job.DeleteThumbnailsFromHomeDirectory, request)

        End Sub
#End Region

#Region "GetThumbnailPathList"
        ''' <summary>
        ''' Returns the reply text as it is, with no null check and no splitting. GetPreviewPathList
        ''' and SaveDocumentPdfPreview do the same.
        ''' </summary>
        Public Overrides Function GetThumbnailPathList(documentId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Return WebServiceProvider.Execute(Job.GetThumbnailPathList, request).ToString
        End Function
#End Region

#Region "GetPreviewPathList"
        ''' <summary>
        ''' Same as GetThumbnailPathList but for the preview job. Any delimiter inside the returned
        ''' text is not handled here.
        ''' </summary>
        Public Overrides Function GetPreviewPathList(documentId As Integer) As String
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Return WebServiceProvider.Execute(Job.GetPreviewPathList, request).ToString
        End Function
#End Region

#Region "DeleteAllVersions"
        ''' <summary>
        ''' The culture name comes from CultureInfo.CurrentCulture of the calling thread, not from a
        ''' parameter. The same call can therefore send different names from differently configured
        ''' threads. ImplementMSOPproperties, its variants and UpdateLetterMergeSource read the
        ''' culture the same way.
        ''' </summary>
        Public Overrides Sub DeleteAllVersions(documentId As Integer, actionType As ActionType, keepDocumentCheckedOut As Boolean,
                                               encryptContractId As Integer, oldKey As String, newKey As String, homeDirectoryPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("keepDocumentCheckedOut", keepDocumentCheckedOut)
            request.Parameters.Add("encryptContractId", encryptContractId)
            ' oldKey and newKey are forwarded as opaque strings alongside encryptContractId.
            ' Nothing in this method reads or checks them.
            request.Parameters.Add("oldKey", oldKey)
            request.Parameters.Add("newKey", newKey)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)
            request.Parameters.Add("homeDirectoryPath", homeDirectoryPath)

            WebServiceProvider.Execute(Job.DocumentDeleteAllVersions, request)



        End Sub
#End Region

#Region "ChangeStatus"
        ''' <summary>
        ''' Changes the status of the listed documents in one job. The reply is read as an
        ''' Integer-to-String dictionary, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function ChangeStatus(documentIds As String, newStatusId As Integer, changedOnDocumentFlow As Boolean, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            Dim request As New Provider.Request

            ' documentIds is a single string naming the documents. It is not split or validated
            ' here.
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("newStatusId", newStatusId)
            request.Parameters.Add("changedOnDocumentFlow", changedOnDocumentFlow)
            ' callerSource is sent here as an Integer, while Save and SaveStatus send it as text.
            request.Parameters.Add("callerSource", CInt(callerSource))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentsStatus, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlStringNew is the dictionary parser. The same call reads the replies of
                ' LockMultiple, UnlockMultiple and the multiple ChangeDocumentType.
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If
        End Function
#End Region

#Region "Change_UseAsSource"

        ''' <summary>
        ''' Sends documentId and the new useAsSource flag, and the reply is discarded.
        ''' </summary>
        Public Overrides Sub Change_UseAsSource(documentId As Integer, useAsSource As Boolean)

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("useAsSource", useAsSource)

            WebServiceProvider.Execute(Job.ChangeDocumentUseAsSource, request)

        End Sub

#End Region

#Region "Lock / Unlock"
        ''' <summary>
        ''' Sends documentId, changedOnDocumentFlow and userId to the lock job and ignores the
        ''' reply.
        ''' </summary>
        Public Overrides Sub Lock(documentId As Integer, changedOnDocumentFlow As Boolean, userId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("changedOnDocumentFlow", changedOnDocumentFlow)
            request.Parameters.Add("userId", userId)

            WebServiceProvider.Execute(Job.Lock, request)
        End Sub

        ''' <summary>
        ''' Counterpart of Lock without the flow flag. Only documentId and userId are sent, to
        ''' Job.UnLock.
        ''' </summary>
        Public Overrides Sub Unlock(documentId As Integer, userId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("userId", userId)

            WebServiceProvider.Execute(Job.UnLock, request)
        End Sub

        ''' <summary>
        ''' Locks several documents in one job. The reply is read as an Integer-to-String
        ''' dictionary, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LockMultiple(documentIds As String, changedOnDocumentFlow As Boolean) As GartaNiaDictionary(Of Integer, String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("changedOnDocumentFlow", changedOnDocumentFlow)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LockMultiple, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Counterpart of LockMultiple, with the same reply handling.
        ''' </summary>
        Public Overrides Function UnlockMultiple(documentIds As String) As GartaNiaDictionary(Of Integer, String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.UnlockMultiple, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' The reply is read as an Integer-to-String dictionary, and callerSource is sent as an
        ''' Integer.
        ''' </summary>
        Public Overrides Function ChangeDocumentType(documentIds As String, newDocumentTypeId As Integer, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("newDocumentTypeId", newDocumentTypeId)
            request.Parameters.Add("callerSource", CInt(callerSource))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ChangeDocumentTypeMultiple, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString)
            End If

        End Function
#End Region

#Region "ShowActiveVersionForPictures"
        ''' <summary>
        ''' documentIds is one string. The reply is parsed by FromXmlStringNew into a dictionary
        ''' from Integer keys to lists of strings.
        ''' </summary>
        Public Overrides Function ShowActiveVersionForPictures(documentIds As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of String))

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowActiveVersionForPictures, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of String)).FromXmlStringNew(response.ToString)
            End If

        End Function
#End Region

#Region "LetterMerge"
        ''' <summary>
        ''' Clearing happens right before ToXmlString. Moving it after the serialization would send
        ''' the uncleared data.
        ''' </summary>
        Public Overrides Function CreateLetterMergeDocumentFromTemplate(letterMailingListId As Integer, gartaNiaDocumentId As Integer,
                    uploadDocumentPath As String, document As Model.Document, actionType As ActionType,
                    cultureName As String, comment As String, key As String) As Model.Document
            Dim request As New Provider.Request

            request.Parameters.Add("letterMailingListId", letterMailingListId)
            request.Parameters.Add("gartaNiaDocumentId", gartaNiaDocumentId)
            request.Parameters.Add("uploadDocumentPath", uploadDocumentPath)
            document.ClearExcessiveDataBeforeToXmlOnClient()
            request.Parameters.Add("document", document.ToXmlString())
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("cultureName", cultureName)
            request.Parameters.Add("comment", comment)
            ' key is forwarded as opaque text, as in the Outlook and Office upload methods.
            request.Parameters.Add("key", key)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CreateLetterMergeDocumentFromTemplate, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' documentId goes in, and one document or Nothing comes out.
        ''' </summary>
        Public Overrides Function LoadLetterMergeSource(documentId As Integer) As Model.Document
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadLetterMergeSource, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends the whole CheckInParameters object. A null reply returns Nothing, which is 0, and
        ''' non-numeric text makes CInt throw.
        ''' </summary>
        Public Overrides Function CheckIn(checkInParameters As DocumentProcess.CheckInParameters) As Integer

            Dim request As New Provider.Request

            request.Parameters.Add("checkInParameters", checkInParameters, Me.Provider)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckInEx, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Returns the raw reply text, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function UpdateLetterMergeSource(documentId As Integer) As String

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.UpdateLetterMergeSource, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function
#End Region

#Region "CreateLinkToDocument"
        ''' <summary>
        ''' Makes a full LoadById round trip, without parts, only to read document.Number. Returns
        ''' String.Empty when the document is not found or no service URL is available.
        ''' </summary>
        Public Overrides Function CreateLinkToDocument(documentId As Integer) As String

            Dim document As Model.Document = LoadById(documentId, False)
            If document IsNot Nothing Then
                Dim serviceUrl As String = GetDocumentServiceUrl()
                If Not String.IsNullOrEmpty(serviceUrl) Then
                    ' For the service URL "srv/app/documentservice.aspx" and a Number of "A-15",
                    ' the result is "srv/app/documentservice.aspx?number=A-15". String.Format
                    ' inserts Number exactly as it is.
                    Return String.Format("{0}?number={1}", serviceUrl, document.Number)
                End If
            End If

            Return String.Empty

        End Function

        ''' <summary>
        ''' Uses the custom web server URL when the provider uses the logged user, otherwise the
        ''' default web server URL. The last path segment is then replaced by
        ''' "documentservice.aspx".
        ''' </summary>
        Public Overrides Function GetDocumentServiceUrl() As String

            Dim link As String = String.Empty
            Dim url As String = ""
            ' LoggedUserUsed is read again on every call, so the server chosen can differ between
            ' two calls on the same instance.
            If WebServiceProvider.LoggedUserUsed Then
                url = ApplicationContext.CurrentCustomWebServer.Url
            Else
                url = ApplicationContext.CurrentWebServer.Url
            End If

            If Not String.IsNullOrEmpty(url) Then
                ' Everything up to and including the last '/' is kept, so "srv/app/service.asmx"
                ' becomes "srv/app/documentservice.aspx". A URL without '/' gives only
                ' "documentservice.aspx", because LastIndexOf returns -1 and Substring(0, 0) is
                ' empty.
                Dim lastIndex = url.LastIndexOf("/"c)
                link = url.Substring(0, lastIndex + 1) & "documentservice.aspx"
            End If

            Return link

        End Function
#End Region

#Region "CreateLinkToDNO"
        ''' <summary>
        ''' Builds a dnolink.aspx link. tableId is the number of TableId.Document and itemNumber is
        ''' document.Id. action is the enum member name from ToString, not its number, and
        ''' shortcutid defaults to 0. Returns String.Empty when the document is not found or the URL
        ''' is empty.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(documentId As Integer, action As TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String

            Dim document As Model.Document = LoadById(documentId, False)
            If document IsNot Nothing Then
                Dim link As String = ""
                Dim url As String = ""
                If WebServiceProvider.LoggedUserUsed Then
                    url = ApplicationContext.CurrentCustomWebServer.Url
                Else
                    url = ApplicationContext.CurrentWebServer.Url
                End If
                If Not String.IsNullOrEmpty(url) Then
                    Dim lastIndex = url.LastIndexOf("/"c)
                    link = url.Substring(0, lastIndex + 1) & "dnolink.aspx"
                    ' For the URL "srv/app/service.asmx", document Id 42, action Open and
                    ' shortcutId 0, the result is "srv/app/dnolink.aspx?tableId=" followed by the
                    ' TableId.Document number, then "&itemNumber=42&action=Open&shortcutid=0".
                    Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}&shortcutid={4}", link,
                             CInt(Enums.TableId.Document).ToString, document.Id.ToString, action.ToString, shortcutId.ToString)
                End If
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Builds the same kind of link with action fixed to the name Open and documentVersionId in
        ''' place of shortcutid. Like the other overload, it loads the document first only to
        ''' confirm it exists and to read its Id.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(documentId As Integer, documentVersionId As Integer) As String

            Dim document As Model.Document = LoadById(documentId, False)
            Dim action As String = TypeDNOShortcutAction.Open.ToString()
            If document IsNot Nothing Then
                Dim link As String = ""
                Dim url As String = ""
                If WebServiceProvider.LoggedUserUsed Then
                    url = ApplicationContext.CurrentCustomWebServer.Url
                Else
                    url = ApplicationContext.CurrentWebServer.Url
                End If

                ' The URL is cut at its last '/' as in GetDocumentServiceUrl. For
                ' "srv/app/service.asmx", Id 42 and documentVersionId 7, the query ends
                ' "&itemNumber=42&action=Open&documentVersionId=7".
                Dim lastIndex = url.LastIndexOf("/"c)
                link = url.Substring(0, lastIndex + 1) & "dnolink.aspx"
                Return String.Format("{0}?tableId={1}&itemNumber={2}&action={3}&documentVersionId={4}", link,
                         CInt(Enums.TableId.Document).ToString, document.Id.ToString, action, documentVersionId.ToString)
            Else
                Return String.Empty
            End If
        End Function

#End Region

#Region "ImplementMSOPproperties"
        ''' <summary>
        ''' Single-document form. It sends the id, the numeric actionType, the comment and the
        ''' thread's culture name, and returns the raw reply text or Nothing.
        ''' </summary>
        Public Overrides Function ImplementMSOPproperties(documentId As Integer, actionType As Enums.ActionType, comment As String) As String

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ImplementMSOPproperties, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Sends the same four keys with documentIds in place of documentId, and reads the reply as
        ''' an Integer-to-String dictionary.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesMultiple(documentIds As String, actionType As Enums.ActionType, comment As String) As GartaNiaDictionary(Of Integer, String)
            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ImplementMSOPpropertiesMultiple, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString())
            End If
        End Function

        ''' <summary>
        ''' The key "projectProfleId" matches the parameter name letter for letter.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesFromFile(documentId As Integer, projectProfleId As Integer,
                        actionType As Enums.ActionType, comment As String) As String

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("projectProfleId", projectProfleId)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ImplementMSOPpropertiesFromFile, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If
        End Function

        ''' <summary>
        ''' Multiple form of ImplementMSOPpropertiesFromFile. It combines the documentIds key with
        ''' projectProfleId and returns a dictionary, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesFromFileMultiple(documentIds As String, projectProfleId As Integer,
                        actionType As Enums.ActionType, comment As String) As GartaNiaDictionary(Of Integer, String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            request.Parameters.Add("projectProfleId", projectProfleId)
            request.Parameters.Add("actionType", CInt(actionType))
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("cultureName", Globalization.CultureInfo.CurrentCulture.Name)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ImplementMSOPpropertiesFromFileMultiple, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of Integer, String).FromXmlStringNew(response.ToString())
            End If
        End Function

#End Region

#Region "ReExtract"
        ''' <summary>
        ''' extension is an Integer, and dateFrom is forwarded as given.
        ''' </summary>
        Public Overrides Sub ReExtract(extension As Integer, dateFrom As Date)

            Dim request As New Provider.Request
            request.Parameters.Add("extension", extension)
            request.Parameters.Add("dateFrom", dateFrom)

            WebServiceProvider.Execute(Job.ReExtract, request)

        End Sub

        ''' <summary>
        ''' Single-document form: only documentId is sent, to a separate job, and the reply is
        ''' ignored.
        ''' </summary>
        Public Overrides Sub ReExtractById(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            WebServiceProvider.Execute(Job.ReExtractById, request)

        End Sub
#End Region

#Region "CheckNameExits"

        ''' <summary>
        ''' Sends the parent, the candidate name, the extension and the creation path, with
        ''' parentType as a number. The Boolean comes from CBool with no null branch.
        ''' </summary>
        Public Overrides Function CheckNameUsingCreationPath(parentId As Integer, parentType As NodeType, candidateName As String, extension As String,
                                                             creationPath As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("candidateName", candidateName)
            request.Parameters.Add("extension", extension)
            request.Parameters.Add("creationPath", creationPath)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckDocumentNameUsingCreationPath, request)
            Return CBool(response.ToString)

        End Function

        ''' <summary>
        ''' Sends the same parent keys and creationPath as CheckNameUsingCreationPath, without a
        ''' name or extension, and reads the reply the same way.
        ''' </summary>
        Public Overrides Function CheckPictureFoldersInCreationPath(parentId As Integer, parentType As NodeType, creationPath As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("creationPath", creationPath)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckPictureFoldersInCreationPath, request)
            Return CBool(response.ToString)

        End Function
#End Region

#Region "Excel References"

        ''' <summary>
        ''' A Nothing list is sent as an empty string, so the "referencedIds" key is always present.
        ''' </summary>
        Public Overrides Sub UpdateExcelReferences(documentId As Integer, referencedIds As GartaNiaObjectList(Of Integer))

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            ' The single-line If/Else picks one of two Add calls that use the same key, so
            ' "referencedIds" is added exactly once either way.
            If referencedIds IsNot Nothing Then request.Parameters.Add("referencedIds", referencedIds.ToXmlString) Else request.Parameters.Add("referencedIds", String.Empty)

            WebServiceProvider.Execute(Job.UpdateExcelReferences, request)

        End Sub

        ''' <summary>
        ''' Returns the referenced documents as a list, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function LoadExcelReferences(documentId As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExcelReferences, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function

#End Region

#Region "DocumentCount"

        ''' <summary>
        ''' CInt reads the reply with no null check, and non-numeric text throws
        ''' InvalidCastException. GetDocumentCountByParentIds and GetDailyMailDocumentsCount behave
        ''' the same way.
        ''' </summary>
        Public Overrides Function GetDocumentCountByParent(parentId As Integer, parentType As NodeType) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("parentType", CInt(parentType))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentCountByParent, request)
            Return CInt(response.ToString)

        End Function

        ''' <summary>
        ''' parentIds is one string of ids, and a single Integer count comes back for all of them
        ''' together.
        ''' </summary>
        Public Overrides Function GetDocumentCountByParentIds(parentIds As String, parentType As NodeType) As Integer

            Dim request As New Provider.Request
            request.Parameters.Add("parentIds", parentIds)
            request.Parameters.Add("parentType", CInt(parentType))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentCountByParentIds, request)
            Return CInt(response.ToString)

        End Function
#End Region

#Region "ChangeDocumentType"
        ''' <summary>
        ''' Single-document overload. It sends both the current and the new type id, whereas the
        ''' multiple overload sends only newDocumentTypeId. callerSource is sent as an Integer.
        ''' </summary>
        Public Overrides Sub ChangeDocumentType(currentTypeId As Integer, newTypeId As Integer, documentId As Integer, Optional callerSource As CallerSource = CallerSource.General)

            Dim request As New Provider.Request
            request.Parameters.Add("currentTypeId", currentTypeId)
            request.Parameters.Add("newTypeId", newTypeId)
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("callerSource", CInt(callerSource))

            WebServiceProvider.Execute(Job.ChangeDocumentType, request)

        End Sub
#End Region

#Region "Load images"

        ''' <summary>
        ''' The reply is parsed into a String-to-byte-array dictionary, or Nothing on a null reply.
        ''' LoadThumbnails and LoadPreviews read their replies the same way.
        ''' </summary>
        Public Overrides Function LoadThumbnailsAndPreviews(documentId As Integer) As GartaNiaDictionary(Of String, Byte())

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadImages, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of String, Byte()).FromXmlStringNew(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Thumbnails only. It uses the same documentId key and dictionary parsing as
        ''' LoadThumbnailsAndPreviews.
        ''' </summary>
        Public Overrides Function LoadThumbnails(documentId As Integer) As GartaNiaDictionary(Of String, Byte())

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadThumbnailImages, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of String, Byte()).FromXmlStringNew(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Previews only, with the same request and parsing as LoadThumbnails.
        ''' </summary>
        Public Overrides Function LoadPreviews(documentId As Integer) As GartaNiaDictionary(Of String, Byte())

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPreviewImages, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaDictionary(Of String, Byte()).FromXmlStringNew(response.ToString)
            End If

        End Function
#End Region

#Region "LoadIdByFileId"
        ''' <summary>
        ''' Always throws NotImplementedException, and no job is sent.
        ''' </summary>
        Public Overrides Function LoadIdByFileId(fileId As Integer) As GartaNiaObjectList(Of Integer)
            Throw New NotImplementedException("WebServiceProvider provider shouldn't call LoadIdByFileId method for this object type")
        End Function
#End Region

#Region "SplitFromResponce"
        ''' <summary>
        ''' Splits a create reply into document XML and feedback text, which are joined by the
        ''' separator literal below. Every exit leaves feedBackMessages non-Nothing. Any exception,
        ''' including XML that FromXml cannot read, ends with document Nothing and an empty message,
        ''' and the exception is not rethrown.
        ''' </summary>
        Private Sub SplitFromResponce(provider As Provider, response As String, ByRef document As Model.Document, ByRef feedBackMessages As String)

            ' An empty reply or a missing provider returns at once with no document and an empty
            ' message, without parsing anything.
            If String.IsNullOrEmpty(response) Or provider Is Nothing Then
                document = Nothing
                feedBackMessages = String.Empty
                Exit Sub
            End If

            Try
                ' The separator is a fixed literal, so the job producing these replies must join
                ' the parts with exactly this text.
                Dim seperator = New String() {"#^!!!^#"}
                ' RemoveEmptyEntries drops empty parts, so parts can shift. For "XML, separator,
                ' message" the parts are the XML and the message. A reply that starts with the
                ' separator leaves the message at index 0, where it is then read as XML.
                Dim result As String() = response.Split(seperator, StringSplitOptions.RemoveEmptyEntries)
                ' Only a reply made of nothing but separators gives zero parts.
                If result.Length = 0 Then
                    document = Nothing
                    feedBackMessages = String.Empty
                    Exit Sub

                ElseIf result.Length > 0 Then

                    ' A blank first part or the marker text "Empty GartaNiaObject" means no
                    ' document; the message part is still read below.
                    If String.IsNullOrEmpty(result(0).Trim) OrElse result(0) = "Empty GartaNiaObject" Then
                        document = Nothing
                        feedBackMessages = String.Empty
                    Else
                        ' The first part is wrapped in a Response, so the same ToXmlElement conversion
                        ' is used as for a reply that holds only a document.
                        Dim providerResponse As New Provider.Response(result(0))
                        document = Model.Document.FromXml(provider, providerResponse.ToXmlElement)
                    End If

                End If
                If result.Length > 1 Then
                    ' A blank second part leaves feedBackMessages at whatever value the caller
                    ' passed in. The check at the end replaces only Nothing.
                    If Not String.IsNullOrEmpty(result(1).Trim) Then
                        ' For a reply of document XML, the separator and then " Saved", this
                        ' assigns " Saved" untrimmed. Trim is used only for the emptiness test.
                        feedBackMessages = result(1)
                    End If
                End If
            Catch ex As Exception
                document = Nothing
                feedBackMessages = String.Empty
            End Try

            ' Covers replies with a single part, where feedBackMessages would otherwise keep the
            ' caller's incoming value, which may be Nothing.
            If feedBackMessages Is Nothing Then
                feedBackMessages = String.Empty
            End If

        End Sub

#End Region

#Region "AddToNeededToConvertVideo"
        ''' <summary>
        ''' The key is "documentid" in lower case, as in the thumbnail and daily-mail methods that
        ''' follow.
        ''' </summary>
        Public Overrides Sub AddToNeededToConvertVideo(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            WebServiceProvider.Execute(Job.AddToNeededToConvertVideo, request)

        End Sub
#End Region

#Region "CreateThumbnailFromUploadedFile"

        ''' <summary>
        ''' Sends documentid, uploadFileName and pageNumber, and the reply is discarded.
        ''' </summary>
        Public Overrides Sub CreateThumbnailFromUploadedFile(documentId As Integer, uploadFileName As String, pageNumber As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            request.Parameters.Add("uploadFileName", uploadFileName)
            request.Parameters.Add("pageNumber", pageNumber)
            WebServiceProvider.Execute(Job.CreateThumbnailFromUploadedFile, request)

        End Sub

#End Region

#Region "SaveUploadedByUserPreviewThumbnail"

        ''' <summary>
        ''' Forwards both paths and pageNumber under the lower-case documentid key, and ignores the
        ''' reply.
        ''' </summary>
        Public Overrides Sub SaveUploadedByUserPreviewThumbnail(documentId As Integer, pathToPreview As String, pathToThumbnail As String, pageNumber As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            request.Parameters.Add("pathToPreview", pathToPreview)
            request.Parameters.Add("pathToThumbnail", pathToThumbnail)
            request.Parameters.Add("pageNumber", pageNumber)
            WebServiceProvider.Execute(Job.SaveUploadedByUserPreviewThumbnail, request)

        End Sub

#End Region

#Region "GetUploadedByUserThumbnailPath"

        ''' <summary>
        ''' Returns the raw reply text, or Nothing on a null reply.
        ''' </summary>
        Public Overrides Function GetUploadedByUserThumbnailPath(documentId As Integer) As String

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetUploadedByUserThumbnailPath, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return response.ToString
            End If

        End Function

#End Region

#Region "MakeThumbnailDefault"
        ''' <summary>
        ''' pageNumber is forwarded without any range check in this method.
        ''' </summary>
        Public Overrides Sub MakeThumbnailDefault(documentId As Integer, pageNumber As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            request.Parameters.Add("pageNumber", pageNumber)
            WebServiceProvider.Execute(Job.MakeThumbnailDefault, request)

        End Sub
#End Region

#Region "RemoveFromDailyMail"

        ''' <summary>
        ''' Sends documentid only and ignores the reply.
        ''' </summary>
        Public Overrides Sub RemoveFromDailyMail(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            WebServiceProvider.Execute(Job.RemoveFromDailyMail, request)

        End Sub

#End Region

#Region "GetDailyMailDocumentsCount"

        Public Overrides Function GetDailyMailDocumentsCount() As Integer

            Dim request As New Provider.Request
            Return CInt(WebServiceProvider.Execute(Job.GetDailyMailDocumentsCount, request).ToString)

        End Function

#End Region

#Region "CanViewDailyMailDocument"

        ''' <summary>
        ''' Sends documentid and userId, and the result is the CBool of the reply, with no null
        ''' branch.
        ''' </summary>
        Public Overrides Function CanViewDailyMailDocument(documentId As Integer, userId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            request.Parameters.Add("userId", userId)
            Return CBool(WebServiceProvider.Execute(Job.CanViewDailyMailDocument, request).ToString)

        End Function

#End Region

#Region "EditConfidential"

        ''' <summary>
        ''' newValue is sent as a Boolean under its own key beside documentid.
        ''' </summary>
        Public Overrides Sub EditConfidential(documentId As Integer, newValue As Boolean)

            Dim request As New Provider.Request
            request.Parameters.Add("documentid", documentId)
            request.Parameters.Add("newValue", newValue)
            WebServiceProvider.Execute(Job.EditDocumentConfidential, request)

        End Sub

#End Region

#Region "SaveDailyMailParts"

        ''' <summary>
        ''' The document is cleared before serializing. entryDataId and logEntryId default to 0 and
        ''' are always sent.
        ''' </summary>
        Public Overrides Sub SaveDailyMailParts(document As Model.Document, Optional entryDataId As Integer = 0, Optional logEntryId As Integer = 0)

            Dim request As New Provider.Request
            document.ClearExcessiveDataBeforeToXmlOnClient()
            request.Parameters.Add("document", document.ToXmlString)
            request.Parameters.Add("entryDataId", entryDataId)
            request.Parameters.Add("logEntryId", logEntryId)

            WebServiceProvider.Execute(Job.SaveDailyMailParts, request)

        End Sub

#End Region

#Region "LoadByIdentity"

        Public Overrides Function LoadByIdentity(identity As String) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            ' identity is one string, forwarded unchanged, and the reply is parsed as a document
            ' list.
            request.Parameters.Add("identity", identity)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDocumentsByIdentity, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "LoadAllFromFile"

        ''' <summary>
        ''' Sends fileId to the all-documents job. LoadAllFromFileWithoutPermissions sends the same
        ''' key to a different job.
        ''' </summary>
        Public Overrides Function LoadAllFromFile(fileId As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            request.Parameters.Add("fileId", fileId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllDocumentsInFile, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "SavePreview"

        ''' <summary>
        ''' Sends the id, updateRecentlyUsed and showPublishVersion. showPublishVersion defaults to
        ''' False and is always sent.
        ''' </summary>
        Public Overrides Function ShowPdfPreview(documentId As Integer,
                             updateRecentlyUsed As Boolean, Optional showPublishVersion As Boolean = False) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("id", documentId)
            request.Parameters.Add("updateRecentlyUsed", updateRecentlyUsed)
            request.Parameters.Add("showPublishVersion", showPublishVersion)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ShowPdfPreview, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Both paths are optional keys and are left out when empty.
        ''' </summary>
        Public Overrides Sub SavePdfPreview(documentId As Integer, previewPath As String, contentPath As String)

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            If Not String.IsNullOrEmpty(previewPath) Then request.Parameters.Add("previewPath", previewPath)
            If Not String.IsNullOrEmpty(contentPath) Then request.Parameters.Add("contentPath", contentPath)

            WebServiceProvider.Execute(Job.SavePdfPreview, request)

        End Sub

        Public Overrides Function SaveDocumentPdfPreview(documentId As Integer) As String

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentPdfPreview, request)

            Return response.ToString

        End Function

#End Region

#Region "SaveEmailInfo"
        ''' <summary>
        ''' Always throws NotImplementedException, and no job is sent.
        ''' </summary>
        Public Overrides Sub SaveEmailInfo(parentFolderId As Integer, documentId As Integer, subject As String, sender As String,
                                           recipient As String, sentDate As String, sentDateD As Date, isShortcut As Boolean)

            Throw New NotImplementedException("Web service provider shouldn't call SaveEmailInfo method for this object type")

        End Sub

#End Region

#Region "DeleteEmailInfo"
        ''' <summary>
        ''' Always throws NotImplementedException, and no job is sent.
        ''' </summary>
        Public Overrides Sub DeleteEmailInfo(parentFolderId As Integer, documentId As Integer,
                                            isShortcut As Boolean)
            Throw New NotImplementedException("Web service provider shouldn't call DeleteEmailInfo method for this object type")

        End Sub

#End Region

#Region "GetDocumentSize"
        ''' <summary>
        ''' Long.Parse has no fallback, so an empty or non-numeric reply throws FormatException.
        ''' Parsing uses the current culture.
        ''' </summary>
        Public Overrides Function GetDocumentSize(documentId As Integer, key As String) As Long

            ' key is forwarded alongside documentId without any check.
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("key", key)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentSize, request)
            ' A reply of "1048576" returns 1048576. The Long result can hold sizes beyond
            ' Integer.MaxValue, which CInt could not.
            Return Long.Parse(response.ToString)

        End Function
#End Region

#Region "GetSentDateFromEmailInfo"
        ''' <summary>
        ''' Always throws NotImplementedException, and no job is sent.
        ''' </summary>
        Public Overrides Function GetSentDateFromEmailInfo(documentId As Integer) As Date
            Throw New NotImplementedException("Web service provider shouldn't call GetSentDateFromEmailInfo method for this object type")

        End Function
#End Region

#Region "LoadAllFromFileWithoutPermissions"
        ''' <summary>
        ''' Sends the same fileId key as LoadAllFromFile, but to the WithoutPermissions job.
        ''' </summary>
        Public Overrides Function LoadAllFromFileWithoutPermissions(fileId As Integer) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("fileId", fileId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllFromFileWithoutPermissions, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "SavePreviewThumbNailPath"

        ''' <summary>
        ''' Sends both paths, pageNumber and errorMessage in one request, and the reply is ignored.
        ''' </summary>
        Public Overrides Sub SavePreviewThumbnailPathes(documentId As Integer, pathToThumbnail As String, pathToPreview As String,
                                    pageNumber As Integer, errorMessage As String)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("pathToThumbnail", pathToThumbnail)
            request.Parameters.Add("pathToPreview", pathToPreview)
            request.Parameters.Add("pageNumber", pageNumber)
            request.Parameters.Add("errorMessage", errorMessage)

            WebServiceProvider.Execute(Job.SavePreviewThumbnailPathes, request)

        End Sub

#End Region

#Region "UndoCheckOutOfAnotherUser"

        ''' <summary>
        ''' Only documentId is sent, and the reply is ignored.
        ''' </summary>
        Public Overrides Sub UndoCheckOutOfAnotherUser(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            WebServiceProvider.Execute(Job.UndoCheckOutOfAnotherUser, request)

        End Sub

#End Region

#Region "LoadPhrasesByCustomFieldName"
        ''' <summary>
        ''' customFieldNameList is one string forwarded as given, and the phrases come back parsed
        ''' as documents.
        ''' </summary>
        Public Overrides Function LoadPhrasesByCustomFieldNameList(customFieldNameList As String) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("customFieldNameList", customFieldNameList)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPhrasesByCustomFieldNameList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function
#End Region

#Region "LoadPhrasesByIdList"
        ''' <summary>
        ''' As in LoadListFromIdList, idList is a single string, but here it goes to the phrase job.
        ''' </summary>
        Public Overrides Function LoadPhrasesByIdList(idList As String) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("idList", idList)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPhrasesByIdList, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function
#End Region

#Region "LoadPhrasesByMergeType"
        ''' <summary>
        ''' mergeType is converted with CInt before it is sent.
        ''' </summary>
        Public Overrides Function LoadPhrasesByMergeType(mergeType As Model.Document.PhraseMergeTypeEnum) As GartaNiaObjectList(Of Model.Document)
            Dim request As New Provider.Request
            request.Parameters.Add("mergeType", CInt(mergeType))

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPhrasesByMergeType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function
#End Region

#Region "CreateDistributionDocument"

        ''' <summary>
        ''' Every id and flag is forwarded unchanged, and the result comes from FromXml, or Nothing
        ''' on a null reply.
        ''' </summary>
        Public Overrides Function CreateDistributionDocument(documentId As Integer, contactId As Integer, documentRegistrationId As Integer,
                    useRecipientsFile As Boolean, distributionFileId As Integer, distributionFolderName As String, cultureName As String) As Model.Document

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("contactId", contactId)
            request.Parameters.Add("documentRegistrationId", documentRegistrationId)
            request.Parameters.Add("useRecipientsFile", useRecipientsFile)
            request.Parameters.Add("distributionFileId", distributionFileId)
            request.Parameters.Add("distributionFolderName", distributionFolderName)
            request.Parameters.Add("cultureName", cultureName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.MailMergeCreateDistributionDocument, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

#End Region

#Region "CreateSigningDistributionDocument"

        ''' <summary>
        ''' The parameter TableId is sent under the key "tableId".
        ''' </summary>
        Public Overrides Function CreateSigningDistributionDocument(documentId As Integer, recordId As Integer, TableId As TableId, distributionParentId As Integer,
                                                            distributionParentType As NodeType, distributionFolderName As String, cultureName As String) As Model.Document
            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", TableId)
            request.Parameters.Add("distributionFolderName", distributionFolderName)
            request.Parameters.Add("distributionParentId", distributionParentId)
            ' distributionParentType is added as the enum.
            request.Parameters.Add("distributionParentType", distributionParentType)
            request.Parameters.Add("cultureName", cultureName)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SigningCreateDistributionDocument, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Document.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

#End Region

#Region "PreviewDistributionDoc"

        ''' <summary>
        ''' Builds a preview of a distribution document. The server receives the current user's home
        ''' directory, while the homeDirectory argument is used only on this side.
        ''' </summary>
        Public Overrides Function PreviewDistributionDocument(documentId As Integer, recordId As Integer, tableId As TableId, cultureName As String,
                 homeDirectory As String, options As Shipment.OptionsEnum, pages As GartaNiaObjectList(Of Integer)) As String
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("cultureName", cultureName)
            ' options is a Shipment.OptionsEnum and is sent as its numeric value.
            request.Parameters.Add("options", CInt(options))
            ' A Nothing page list is replaced by an empty one, so ToXmlString always has an
            ' instance and the "pages" key is always sent.
            If pages Is Nothing Then
                pages = New GartaNiaObjectList(Of Integer)
            End If
            request.Parameters.Add("pages", pages.ToXmlString)
            Dim realHomeDirectory As String = String.Empty
            If Me.Provider.CurrentUser IsNot Nothing Then
                realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
            End If
            request.Parameters.Add("realHomeDirectory", realHomeDirectory)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.PreviewDispatchedDocument, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' With the logged user, the reply is Base64 PDF data. It is written to a new file
                ' named by a fresh GUID under homeDirectory, and that path is returned. Each call
                ' creates another file, and this method never deletes one. Otherwise the reply
                ' text is returned unchanged.
                If WebServiceProvider.LoggedUserUsed Then
                    ' A reply that is not valid Base64 throws FormatException here, before any
                    ' file is created.
                    Dim imgBytes As Byte() = System.Convert.FromBase64String(response.ToString)
                    ' Path.Combine joins homeDirectory and the name. An empty homeDirectory gives
                    ' a bare file name, which resolves against the current directory.
                    Dim pdfFilePath As String = IO.Path.Combine(homeDirectory, Guid.NewGuid.ToString() & ".pdf")
                    ' WriteAllBytes overwrites an existing file, but the GUID name makes a clash
                    ' practically impossible. The folder must exist, or DirectoryNotFoundException
                    ' is thrown.
                    System.IO.File.WriteAllBytes(pdfFilePath, imgBytes)
                    Return pdfFilePath
                Else
                    Return response.ToString
                End If
            End If
        End Function

#End Region

#Region "GetDocumentsInformationByName"
        ''' <summary>
        ''' The reply is parsed by DocumentVersionUpdateInfo.FromXml, or Nothing is returned on a
        ''' null reply. parentType is sent as a number.
        ''' </summary>
        Public Overrides Function GetDocumentsInformationByName(documentName As String, extension As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As DocumentImport.DocumentVersionUpdateInfo

            Dim request As New Provider.Request
            request.Parameters.Add("documentName", documentName)
            request.Parameters.Add("extension", extension)
            request.Parameters.Add("fileId", fileId)
            request.Parameters.Add("parentNodeId", parentNodeId)
            request.Parameters.Add("parentType", CInt(parentType))
            request.Parameters.Add("relativePath", relativePath)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentsInformationByName, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.DocumentImport.DocumentVersionUpdateInfo.FromXml(Me.Provider, response.ToXmlElement)
            End If
        End Function

#End Region

#Region "Signing"

        ''' <summary>
        ''' UserId defaults to 0 and is always sent under "userId".
        ''' </summary>
        Public Overrides Sub SaveSigningRoleTypeId(documentId As Integer, newSigningRoleTypeId As Integer, Optional UserId As Integer = 0)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("newSigningRoleTypeId", newSigningRoleTypeId)
            request.Parameters.Add("userId", UserId)
            WebServiceProvider.Execute(Job.SigningSaveRoleTypeId, request)

        End Sub

        Public Overrides Function IsUsedInActiveEnvelope(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsUsedInActiveEnvelope, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(response.ToString)
            End If
        End Function

        ''' <summary>
        ''' documentIds is one string, and a single Boolean covers the whole set. A null reply gives
        ''' False through Nothing.
        ''' </summary>
        Public Overrides Function AreUsedInActiveEnvelope(documentIds As String) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentIds", documentIds)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.AreUsedInActiveEnvelope, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return CBool(response.ToString)
            End If
        End Function

#End Region

#Region "GenerateThumbnail"

        ''' <summary>
        ''' Sends documentId only and ignores the reply.
        ''' </summary>
        Public Overrides Sub GenerateThumbnail(documentId As Integer)

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            WebServiceProvider.Execute(Job.GenerateThumbnail, request)

        End Sub

#End Region

#Region "CheckInLock"

        ''' <summary>
        ''' Returns the Boolean reply, or False on a null reply. GetCheckInLock does the same.
        ''' </summary>
        Public Overrides Function CheckInLock(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckInLock, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString)
            End If

        End Function

        ''' <summary>
        ''' Counterpart of CheckInLock, using the same documentId key. The reply is ignored.
        ''' </summary>
        Public Overrides Sub CheckInUnLock(documentId As Integer)

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            WebServiceProvider.Execute(Job.CheckInUnLock, request)

        End Sub

        Public Overrides Function GetCheckInLock(documentId As Integer) As Boolean

            Dim request As New Provider.Request

            request.Parameters.Add("documentId", documentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetCheckInLock, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString)
            End If

        End Function
#End Region

#Region "RestoreDocumentFromAutomaticDiscardingRecycleBin"
        ''' <summary>
        ''' parentId is sent only when positive, and parentType only when it is not Undefined. The
        ''' defaults therefore reach the job as missing keys, unlike RestoreDocument, which always
        ''' sends both.
        ''' </summary>
        Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(documentId As Integer, Optional parentId As Integer = 0,
                                Optional parentType As NodeType = NodeType.Undefined) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            If parentId > 0 Then
                request.Parameters.Add("parentId", parentId)
            End If
            If parentType <> NodeType.Undefined Then
                ' When sent, parentType is a number, whereas RestoreDocument adds the enum itself.
                request.Parameters.Add("parentType", CInt(parentType))
            End If
            Return CBool(WebServiceProvider.Execute(Job.RestoreFromAutomaticDiscardingRecycleBin, request).ToString)
        End Function
#End Region

#Region "IsNativeDocument"
        Public Overrides Function IsNativeDocument(documentId As Integer) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)

            Return CBool(WebServiceProvider.Execute(Job.IsNativeDocument, request).ToString)
        End Function
#End Region

#Region "LoadTitlesByParent"
        ''' <summary>
        ''' parentNodeType is sent under the key "parentType".
        ''' </summary>
        Public Overrides Function LoadTitlesByParent(parentNodeType As NodeType, parentId As Integer) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            ' The enum is added as it is, not through CInt.
            request.Parameters.Add("parentType", parentNodeType)
            request.Parameters.Add("parentId", parentId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadTitlesByParent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If
        End Function

#End Region

#Region "LoadByNodeId"
        ''' <summary>
        ''' Sends five keys: fileId, nodeTypeId, userId, statusId and loadCustomData. nodeTypeId is
        ''' an Integer here, not a NodeType.
        ''' </summary>
        Public Overrides Function LoadByNodeId(fileId As Integer, nodeTypeId As Integer, userId As Integer, statusId As Integer, loadCustomData As Boolean) As GartaNiaObjectList(Of Model.Document)

            Dim request As New Provider.Request
            request.Parameters.Add("fileId", fileId)
            request.Parameters.Add("nodeTypeId", nodeTypeId)
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("statusId", statusId)
            request.Parameters.Add("loadCustomData", loadCustomData)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByNodeId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim docList As New GartaNiaObjectList(Of Model.Document)
                Return GartaNiaObjectList(Of Model.Document).FromXmlString(Me.Provider.Document, response.ToString)
            End If

        End Function
#End Region

    End Class

End Namespace
