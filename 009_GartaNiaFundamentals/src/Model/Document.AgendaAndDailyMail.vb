' Builds file names for a document from a naming pattern, stores chat conversations inside the
' document's CustomData XML, decides which extensions suit daily mail and signing, maps agenda
' folder and meeting state to the permission function a caller must check, and creates new
' decision and annotated documents. GetFileName reads Title, Number and DocumentStatus, fills the
' pattern, and then calls FixExtension to choose the extension from the requested one or from
' Me.Extension. AddNewConversation has a fixed order: it parses CustomData, appends one entry,
' writes CustomData back and then saves the document. The agenda helpers read Me.AgendaItem and
' its FolderType. Most other Shared members reject a missing provider and hand their arguments
' unchanged to provider.Document.
#Region "Imports"

Imports System.Drawing.Imaging
Imports System.Drawing
Imports Gartania.StringHelperFunctions.ExtensionHelper
Imports GartaNia.Fundamentals.Enums

#End Region

Namespace Model
    Partial Public Class Document
        Inherits GartaNiaObject
        Implements Interfaces.Designer.ICustomData
        Implements Interfaces.IObjectWithParts
        Implements Interfaces.IObjectWithConversations
        Implements Interfaces.Designer.IEditableObject
        Implements Interfaces.IObjectWithPermissions
        Implements Interfaces.IObjectWithOffline
        Implements Interfaces.IAddigionalLogArgumentsSupport

#Region "Constants"

        ''' <summary>
        ''' FixExtension treats a requested extension equal to this value the same as no request at
        ''' all, so the document's own stored Extension is used instead.
        ''' </summary>
        Public Const EXTENTION_FOR_CRYPTED_DOCUMENT As String = ".crypt"

        ''' <summary>
        ''' GetFileName uses this value to recognise a letter target for the .dotm template rule,
        ''' and the daily mail and signing checks both accept it.
        ''' </summary>
        Public Const LetterMergeDocument_Extension As String = ".docx"
        ''' <summary>
        ''' Only the signing check below uses this value.
        ''' </summary>
        Public Const ExcelReferencedMacroDocument_Extension As String = ".xlsm"

#End Region


#Region " Social Components "

#End Region


#Region "GetFileName"
        ''' <summary>
        ''' Build the filename out of the given equation and the document's title, version, number and status.
        ''' </summary>
        ''' <param name="equation">
        ''' The following Syntax is suitable for equations: {T}{N}_{V}. {S} stands for the document status.
        ''' </param>
        ''' <param name="documentExtension">Extension to use; when empty the document's own extension is used.</param>
        ''' <returns>Simple filename e.g. Protokoll_V1.2.docx</returns>
        ''' <remarks></remarks>
        Public Function GetFileName(equation As String, version As String, userTemplatePath As String, documentExtension As String, isLetterMergeSource As Boolean, license As Model.License.License, isDigitalMailDocument As Boolean, Optional ignoreNamingTags As Boolean = False, Optional cutLength As Integer = 50) As String

            ' A missing pattern becomes empty so that the Contains and Replace calls below cannot
            ' fail. In the plain branch an empty pattern then falls back to the title at the check
            ' after the substitutions.
            If (equation Is Nothing) Then equation = String.Empty

            ' The title is read without a null check and is cut to cutLength characters. For
            ' example, an 80 character title with the default of 50 keeps only its first 50
            ' characters.
            Dim filename As String = Title.Substring(0, Math.Min(Title.Length, cutLength))
            ' The version comes from the caller, not from the document, so the same document can
            ' be named for any version.
            Dim documentVersion As String = version
            Dim documentNumber As String = Me.Number
            Dim documentStatusString As String = String.Empty
            ' The status text stays empty when there is no status or when its title is empty, and
            ' it is cut to cutLength in the same way as the title.
            If DocumentStatus Is Nothing = False Then
                If String.IsNullOrEmpty(DocumentStatus.Title) = False Then documentStatusString = DocumentStatus.Title.Substring(0, Math.Min(DocumentStatus.Title.Length, cutLength))
            End If

            ' In this branch each of {T}, {V} and {N} that is missing from the pattern is appended
            ' after a space instead of being skipped. For example, the pattern "{T}" with title
            ' "Report", version "1.2" and number "A-7" becomes "Report 1.2 A-7". {S} is only ever
            ' replaced, never appended.
            If ignoreNamingTags = True Then
                If equation.Contains("{T}") = True Then
                    equation = equation.Replace("{T}", filename)
                Else
                    ' With an empty pattern this branch produces " Report 1.2 A-7" with a leading
                    ' space, so the empty-result fallback further down never applies here.
                    equation = equation & " " & filename
                End If
                If equation.Contains("{V}") = True Then
                    equation = equation.Replace("{V}", documentVersion)
                Else
                    equation = equation & " " & documentVersion
                End If
                If equation.Contains("{N}") = True Then
                    equation = equation.Replace("{N}", documentNumber)
                Else
                    equation = equation & " " & documentNumber
                End If
                ' The status tag is filled when a status title exists and is removed otherwise, so
                ' a literal "{S}" never reaches the file name.
                If String.IsNullOrEmpty(documentStatusString) = False Then
                    If equation.Contains("{S}") = True Then
                        equation = equation.Replace("{S}", documentStatusString)
                    End If
                Else
                    If equation.Contains("{S}") = True Then
                        equation = equation.Replace("{S}", String.Empty)
                    End If
                End If

            Else

                ' Tags are replaced only where they appear, and absent tags add nothing. For
                ' example, "{T}_V{V}" with title "Protokoll" and version "1.2" gives
                ' "Protokoll_V1.2". Replace matches exactly, so "{t}" would stay in the name as
                ' typed.
                equation = equation.Replace("{T}", filename)
                equation = equation.Replace("{V}", documentVersion)
                equation = equation.Replace("{N}", documentNumber)
                If String.IsNullOrEmpty(documentStatusString) = False Then
                    equation = equation.Replace("{S}", documentStatusString)
                Else
                    equation = equation.Replace("{S}", String.Empty)
                End If
            End If


            ' The result can be empty when the pattern was empty or held only tags whose values
            ' were empty. In that case the cut title is used, so the name never consists of only
            ' an extension.
            If equation.Length = 0 Then
                equation = filename
            End If

            ' Digital mail names leave here as they are. They get no FixFileName pass, no
            ' extension and no bracket replacement.
            If isDigitalMailDocument Then
                Return equation
            End If

            '4. Der Dateiname darf keine unerlaubten Zeichen enthalten.
            GartaNia.Fundamentals.Functions.String.FixFileName(equation)

            'Setting extension
            Dim fileExtension As String = FixExtension(documentExtension)
            ' The tag from GetTagForOpenedExcelReferencedDocument depends on this document's Id
            ' and is placed before the extension. It is added only when all of these hold: the
            ' name is not for a letter merge source, the chosen extension is Excel-referenced, and
            ' a license with the ExcelAddin module is given.
            If isLetterMergeSource = False AndAlso
               IsExcelReferencedDocumentExtension(fileExtension) = True AndAlso
               license IsNot Nothing AndAlso license.HasModule(Fundamentals.Model.License.LicenseType.ExcelAddin) = True Then

                equation = equation & GetTagForOpenedExcelReferencedDocument(Me.Id)

            End If

            ' Both sides are compared in lower case, so a template ending ".DOTM" with a chosen
            ' extension of ".DOCX" also takes this branch.
            If String.IsNullOrEmpty(userTemplatePath) = False AndAlso
               userTemplatePath.ToLower().EndsWith(".dotm") AndAlso
               fileExtension.ToLower().Equals(LetterMergeDocument_Extension) Then
                equation = equation & ".docm" 'macro generated letters cannot be docx-files yet
            Else
                ' In every other case the extension returned by FixExtension is appended exactly
                ' as returned, without changing its case.
                equation = equation & fileExtension
            End If

            ' #12950 Document title has chars which were replaces with underline by IIS request validation
            equation = equation.Replace("[", "_").Replace("]", "_")

            ' Because the brackets are replaced after the extension is added, a title such as
            ' "Plan [final]" ends up as "Plan _final_.docx".
            Return equation
        End Function

        ''' <summary>
        ''' Chooses the extension for a file name. A requested extension is used unless it is empty
        ''' or the crypt marker, in which case the document's stored Extension is used. The
        ''' ".gartania" and OneNote rules are then applied. The result can be empty when both the
        ''' request and Me.Extension are empty.
        ''' </summary>
        Public Function FixExtension(documentExtension As String) As String

            Dim fileExtension As String = String.Empty
            ' For example, asking for ".crypt" on a document whose Extension is ".pdf" gives
            ' ".pdf", and asking for ".xlsx" gives ".xlsx" unless the OneNote rule below overrides
            ' it.
            If String.IsNullOrEmpty(documentExtension) OrElse documentExtension = EXTENTION_FOR_CRYPTED_DOCUMENT Then
                fileExtension = Me.Extension
            Else
                fileExtension = documentExtension
            End If

            ' ".gartania" is checked first and always becomes ".html", even for a OneNote document.
            ' Any other OneNote document gets ".zip" whatever extension was asked for.
            If fileExtension = ".gartania" Then
                fileExtension = ".html"
            Else
                If Me.IsOneNoteDocument Then
                    fileExtension = ONENOTE_DOCUMENTSTOREFILE_EXTENSION
                End If
            End If

            Return fileExtension
        End Function

#End Region

#Region " Shared Rules "


#End Region


#Region "IObjectWithCategories"

#End Region ' IObjectWithCategories

#Region "IEditableObject"


#End Region ' IEditableObject




#Region " Status "

#End Region

#Region " Conversations "

        ''' <summary>
        ''' Conversations live as serialized XML text inside a "conversation" child element of the
        ''' root of the document's CustomData, so one XML document is nested as text inside another.
        ''' The whole stored list is read, one entry is appended, the list is written back and the
        ''' document is saved. CustomData must be well-formed XML with a root element, or LoadXml
        ''' throws before anything changes.
        ''' </summary>
        Public Shared Sub AddNewConversation(provider As Provider, document As Document, conversationText As String)
            Dim conversations As New GartaNiaObjectList(Of Notification.Conversation)

            'Existierende Chats laden:
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(document.CustomData)
            ' The relative path "conversation" finds only a direct child of the root element, not
            ' a deeper one.
            Dim conversationsNode As System.Xml.XmlElement = TryCast(doc.DocumentElement.SelectSingleNode("conversation"), System.Xml.XmlElement)
            If conversationsNode Is Nothing Then
                ' When the node is missing it is created and appended, then looked up again so
                ' that it is held as an XmlElement like in the normal case.
                Dim convNode As Xml.XmlNode = doc.CreateNode(Xml.XmlNodeType.Element, "conversation", Nothing)
                doc.DocumentElement.AppendChild(convNode)
                conversationsNode = TryCast(doc.DocumentElement.SelectSingleNode("conversation"), System.Xml.XmlElement)
            End If

            ' After the create step above, the node is found in both paths, so the body below runs
            ' for every call that got past LoadXml.
            If conversationsNode IsNot Nothing Then
                Try
                    ' Empty inner text means no earlier conversations exist, so the list starts
                    ' empty and holds only the new entry.
                    If String.IsNullOrEmpty(conversationsNode.InnerText) = False Then
                        Dim doc2 As New Xml.XmlDocument
                        doc2.LoadXml(conversationsNode.InnerText)
                        ' The stored text must have an "object" root whose first child element
                        ' holds one element per conversation. Each of those elements is turned
                        ' back into a Conversation through FromXml.
                        Dim objectRoot As System.Xml.XmlElement = TryCast(doc2.SelectSingleNode("/object/*"), System.Xml.XmlElement)
                        For Each elementNode As System.Xml.XmlElement In objectRoot.ChildNodes
                            conversations.Add(Notification.Conversation.FromXml(provider, elementNode))
                        Next
                    End If

                    'Neuen Chat hinzufügen:

                    Dim conv As Notification.Conversation = Notification.Conversation.Create(provider)
                    ' The new entry is stamped with the current user's id and name and with the
                    ' local time.
                    conv.UserId = provider.UserId
                    conv.UserName = provider.CurrentUser.UserName
                    conv.Date = DateTime.Now
                    conv.Text = conversationText
                    ' The new entry is appended after the loaded ones, so the earlier entries keep
                    ' their stored order.
                    conversations.Add(conv)

                    'Chat als xml speichern und an Dokument die Daten übergeben und speichern:
                    conversationsNode.InnerText = conversations.ToXmlString()
                    ' CustomData must be assigned before Save so that the saved record carries the
                    ' updated conversation XML.
                    document.CustomData = doc.OuterXml
                    document.Save(True, True, True, False, False, False,
                                  True, True, False, False, Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, Int32.MinValue, Enums.CallerSource.General)
                Catch ex As Exception
                    Throw
                End Try

            End If

        End Sub

#End Region

#Region " Digital Mail "

        ''' <summary>
        ''' The check ignores case and does not need a leading dot. For example, "PDF" becomes
        ''' ".pdf" and returns True, "docx" returns True, and an empty or Nothing value returns
        ''' False.
        ''' </summary>
        Public Shared Function IsExtensionSupportedForDailyMail(extension As String) As Boolean

            If String.IsNullOrEmpty(extension) = True Then
                Return False
            End If

            Dim extCheck As String = extension.ToLower()
            If extCheck.StartsWith(".") = False Then
                extCheck = "." & extCheck
            End If

            ' The image check runs first and receives the lower-cased extension with its dot
            ' already added.
            If IsDocumentImage(extCheck) = True Then Return True 'DocumentImage
            If extCheck = LetterMergeDocument_Extension Then Return True 'Letter
            If extCheck = ".docm" Then Return True
            If extCheck = ".pdf" Then Return True

            Return False

        End Function

        ''' <summary>
        ''' Like the other Shared members below that take a provider, this one throws
        ''' ArgumentNullException only for a missing provider. It passes every other argument
        ''' unchanged to provider.Document, without checking it.
        ''' </summary>
        Public Shared Sub RemoveFromDailyMail(provider As Provider, documentId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.RemoveFromDailyMail(documentId)
        End Sub

        ''' <summary>
        ''' Forwards to provider.Document and returns its count unchanged.
        ''' </summary>
        Public Shared Function GetDailyMailDocumentsCount(provider As Provider) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.GetDailyMailDocumentsCount()
        End Function

        ''' <summary>
        ''' The answer for this document and user comes entirely from provider.Document.
        ''' </summary>
        Public Shared Function CanViewDailyMailDocument(provider As Provider, documentId As Integer, userId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CanViewDailyMailDocument(documentId, userId)
        End Function

        ''' <summary>
        ''' Forwards the new confidential flag for the given document id to provider.Document.
        ''' </summary>
        Public Shared Sub EditConfidential(provider As Provider, documentId As Integer, newValue As Boolean)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.EditConfidential(documentId, newValue)
        End Sub

        ''' <summary>
        ''' entryDataId and logEntryId default to 0 and are forwarded as given, so a caller that
        ''' omits them passes 0.
        ''' </summary>
        Public Shared Sub SaveDailyMailParts(provider As Provider, document As Document, Optional entryDataId As Integer = 0, Optional logEntryId As Integer = 0)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.SaveDailyMailParts(document, entryDataId, logEntryId)
        End Sub

#End Region

#Region "ITenantDataEntity"


        ''' <summary>
        ''' Sets the backing field _FileSize directly from the current length of the checked-out
        ''' file, without going through a property. Nothing happens when CheckOutPath is empty.
        ''' FileInfo.Length throws FileNotFoundException when the path no longer exists.
        ''' </summary>
        Public Sub RecalculateSizeForCheckOutFile()
            If String.IsNullOrEmpty(CheckOutPath) = False Then
                Dim fileInfo As New System.IO.FileInfo(CheckOutPath)
                _FileSize = fileInfo.Length
            End If
        End Sub
#End Region

#Region "Staging"

        ''' <summary>
        ''' Returns the list that provider.Document finds for the given identity string.
        ''' </summary>
        Public Shared Function LoadByIdentity(provider As Provider, identity As String) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadByIdentity(identity)
        End Function

        ''' <summary>
        ''' Returns the documents that provider.Document loads for the given file id.
        ''' </summary>
        Public Shared Function LoadAllFromFile(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadAllFromFile(fileId)
        End Function

#End Region

        ''' <summary>
        ''' Returns True only for PublicEmbedded and ConversationEmbedded. Every other document type
        ''' gives False.
        ''' </summary>
        Public Shared Function DocumentTypeCannotHaveVersions(documentType As GartaNia.Fundamentals.Enums.DocumentType) As Boolean
            Return documentType = Enums.DocumentType.PublicEmbedded OrElse documentType = Enums.DocumentType.ConversationEmbedded
        End Function

        ''' <summary>
        ''' Forwards the document id and the new flag to provider.Document.
        ''' </summary>
        Public Shared Sub Change_UseAsSource(provider As Provider, documentId As Integer, useAsSource As Boolean)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.Change_UseAsSource(documentId, useAsSource)
        End Sub

        ''' <summary>
        ''' Forwards the document id, the document-flow flag and the user id to provider.Document.
        ''' </summary>
        Public Shared Sub Lock(provider As Provider, documentId As Integer, changedOnDocumentFlow As Boolean, userId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.Lock(documentId, changedOnDocumentFlow, userId)
        End Sub

        ''' <summary>
        ''' Forwards the document id and user id to provider.Document.
        ''' </summary>
        Public Shared Sub Unlock(provider As Provider, documentId As Integer, userId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.Unlock(documentId, userId)
        End Sub

        ''' <summary>
        ''' The ids arrive as one string and are forwarded without parsing. The returned dictionary,
        ''' keyed by integer, comes straight from provider.Document.
        ''' </summary>
        Public Shared Function LockMultiple(provider As Provider, documentIds As String, changedOnDocumentFlow As Boolean) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LockMultiple(documentIds, changedOnDocumentFlow)
        End Function
        ''' <summary>
        ''' Like LockMultiple, the id string is forwarded as it is and the provider's dictionary is
        ''' returned unchanged.
        ''' </summary>
        Public Shared Function UnlockMultiple(provider As Provider, documentIds As String) As GartaNiaDictionary(Of Integer, String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.UnlockMultiple(documentIds)
        End Function

        ''' <summary>
        ''' Forwards the file id to provider.Document and returns the list it loads.
        ''' </summary>
        Public Shared Function LoadAllFromFileWithoutPermissions(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadAllFromFileWithoutPermissions(fileId)
        End Function

        ''' <summary>
        ''' The thumbnail and preview paths, page number and error message are forwarded together in
        ''' one call.
        ''' </summary>
        Public Shared Sub SavePreviewThumbnailPathes(provider As Provider, documentId As Integer, pathToThumbnail As String, pathToPreview As String, pageNumber As Integer, errorMessage As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.SavePreviewThumbnailPathes(documentId, pathToThumbnail, pathToPreview, pageNumber, errorMessage)
        End Sub

#Region "Agenda"

        ''' <summary>
        ''' The responsible user is checked before the creator. A document counts as the user's own
        ''' when the current user is either of them. When agendaItem is Nothing the result is False
        ''' even if createdBy matches, and provider is not read at all.
        ''' </summary>
        Public Shared Function IsDocumentOwnAgendaItem(agendaItem As Model.Agenda.AgendaItem, createdBy As Integer, provider As Provider) As Boolean
            'prio: responsible,
            'prio 2: createdBy
            If agendaItem IsNot Nothing Then
                If agendaItem.Responsible = provider.UserId Then Return True
                If createdBy = provider.UserId Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Chooses the permission that governs seeing an item from whether it is the user's own and
        ''' from its parent node type. Any parent type other than a case folder, inbox or agenda
        ''' gives NotDefined. Under Agenda_Agenda the answer is AgendaManager whether or not the
        ''' item is the user's own.
        ''' </summary>
        Public Shared Function GetAgendaFunctionToCheckUserCanSeeItem(isOwnAgendaItem As Boolean,
                                                                      parentType As Fundamentals.Enums.NodeType) As Enums.Function
            Dim agendaFunctionToCheck As Enums.Function = Enums.Function.NotDefined
            If (isOwnAgendaItem = True) Then
                If (parentType = Enums.NodeType.CaseManagement_CaseFolder) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments
                ElseIf (parentType = Enums.NodeType.Agenda_Inbox) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_SeeInboxFolderAndOwnDocuments
                ElseIf (parentType = Enums.NodeType.Agenda_Agenda) Then

                    agendaFunctionToCheck = Enums.Function.Agenda_Agenda_AgendaManager
                End If
            ElseIf (isOwnAgendaItem = False) Then
                If (parentType = Enums.NodeType.CaseManagement_CaseFolder) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_SeeOthersDocuments
                ElseIf (parentType = Enums.NodeType.Agenda_Inbox) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_SeeOthersDocuments
                ElseIf (parentType = Enums.NodeType.Agenda_Agenda) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Agenda_AgendaManager
                End If
            End If
            Return agendaFunctionToCheck
        End Function

        ''' <summary>
        ''' Chooses the permission that governs editing from the agenda folder type and the meeting
        ''' state. The ad-hoc agenda test must stay before the general Agenda test, or ad-hoc items
        ''' would fall into the decision rules. MeetingMaterial and Corrections give NotDefined, and
        ''' any unlisted folder type gives ForbiddenWithoutCheck.
        ''' </summary>
        Public Shared Function GetAgendaFunctionToCheckUserCanEditItem(isOwnAgendaItem As Boolean,
                                                                       folderType As Enums.AgendaCommitteeChild,
                                                                       isAdHoc As Boolean,
                                                                       meetingStatus As Model.Agenda.AgendaMeetingStatus,
                                                                       agendaItemType As Enums.AgendaItemType) As Enums.Function

            Dim agendaFunctionToCheck As Enums.Function = Enums.Function.NotDefined
            If (folderType = Enums.AgendaCommitteeChild.CaseManagement) Then
                If (isOwnAgendaItem = True) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments
                Else
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_EditOthersDocuments
                End If
            ElseIf (folderType = Enums.AgendaCommitteeChild.Inbox) Then
                If (isOwnAgendaItem = True) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_CreateEditDeleteOwnDocuments
                Else
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_EditOthersDocuments
                End If
            ElseIf (folderType = Enums.AgendaCommitteeChild.MeetingMaterial) Then
                agendaFunctionToCheck = Enums.Function.NotDefined
            ElseIf (folderType = Enums.AgendaCommitteeChild.Corrections) Then
                agendaFunctionToCheck = Enums.Function.NotDefined
            ElseIf (folderType = Enums.AgendaCommitteeChild.Agenda AndAlso isAdHoc = True) Then
                ' For ad-hoc items, a meeting whose status is at or past Completed forbids
                ' editing. Otherwise no particular permission is named. The comparison relies on
                ' the numeric order of the AgendaMeetingStatus members.
                If (meetingStatus >= Model.Agenda.AgendaMeetingStatus.Completed) Then
                    agendaFunctionToCheck = Enums.Function.ForbiddenWithoutCheck 'Forbidden
                Else
                    agendaFunctionToCheck = Enums.Function.NotDefined
                End If
            ElseIf (folderType = Enums.AgendaCommitteeChild.Agenda) Then
                ' A Normal item can be edited with the decision permission while the meeting is
                ' below ForcedInMeeting, and a Final item while the meeting is below Closed. Any
                ' other item type, or a later meeting status, is forbidden. Both limits rely on
                ' the numeric order of AgendaMeetingStatus.
                If (agendaItemType = Fundamentals.Enums.AgendaItemType.Normal AndAlso (meetingStatus < Model.Agenda.AgendaMeetingStatus.ForcedInMeeting)) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes
                Else
                    If (agendaItemType = Fundamentals.Enums.AgendaItemType.Final AndAlso (meetingStatus < Model.Agenda.AgendaMeetingStatus.Closed)) Then
                        agendaFunctionToCheck = Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes
                    Else
                        agendaFunctionToCheck = Enums.Function.ForbiddenWithoutCheck
                    End If
                End If
            Else
                agendaFunctionToCheck = Enums.Function.ForbiddenWithoutCheck 'Forbidden
            End If
            Return agendaFunctionToCheck
        End Function

        ''' <summary>
        ''' Chooses the permission that governs deleting, following the same folder layout as the
        ''' edit rule. Ad-hoc agenda items always give NotDefined. A regular agenda item needs
        ''' AgendaManager only when it is fixed and its meeting is still in Plan status, and it is
        ''' forbidden otherwise.
        ''' </summary>
        Public Shared Function GetAgendaFunctionToCheckUserCanDeleteItem(isOwnAgendaItem As Boolean,
                                                                         folderType As Enums.AgendaCommitteeChild,
                                                                         isFixedAgendaItem As Boolean,
                                                                         isAdHoc As Boolean,
                                                                         agendaItem As Model.Agenda.AgendaItem) As Enums.Function

            Dim agendaFunctionToCheck As Enums.Function = Enums.Function.NotDefined
            If (folderType = Enums.AgendaCommitteeChild.CaseManagement) Then
                If (isOwnAgendaItem = True) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments
                Else
                    agendaFunctionToCheck = Enums.Function.Agenda_CaseManagement_DeleteOthersDocuments
                End If
            ElseIf (folderType = Enums.AgendaCommitteeChild.Inbox) Then
                If (isOwnAgendaItem = True) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_CreateEditDeleteOwnDocuments
                Else
                    agendaFunctionToCheck = Enums.Function.Agenda_Inbox_DeleteOthersDocuments
                End If
            ElseIf (folderType = Enums.AgendaCommitteeChild.MeetingMaterial) Then
                agendaFunctionToCheck = Enums.Function.NotDefined
            ElseIf (folderType = Enums.AgendaCommitteeChild.Corrections) Then
                agendaFunctionToCheck = Enums.Function.NotDefined
            ElseIf (folderType = Enums.AgendaCommitteeChild.Agenda AndAlso isAdHoc = True) Then
                agendaFunctionToCheck = Enums.Function.NotDefined
            ElseIf (folderType = Enums.AgendaCommitteeChild.Agenda) Then
                ' A missing agendaItem or a missing meeting makes this test False, so the item
                ' gets ForbiddenWithoutCheck rather than an exception.
                If (isFixedAgendaItem = True) AndAlso (agendaItem IsNot Nothing AndAlso agendaItem.Meeting(True) IsNot Nothing AndAlso agendaItem.Meeting(True).Status = Model.Agenda.AgendaMeetingStatus.Plan) Then
                    agendaFunctionToCheck = Enums.Function.Agenda_Agenda_AgendaManager
                Else
                    agendaFunctionToCheck = Enums.Function.ForbiddenWithoutCheck 'Forbidden
                End If
            Else
                agendaFunctionToCheck = Enums.Function.ForbiddenWithoutCheck 'Forbidden
            End If
            Return agendaFunctionToCheck
        End Function

        ''' <summary>
        ''' Builds the list of jobs allowed for this document's agenda folder and tests membership.
        ''' A document without an AgendaItem, or in a folder type not listed (for example
        ''' Corrections), gets an empty list, so every job returns False.
        ''' </summary>
        Public Function IsAgendaJobAvailable(job As Enums.Job) As Boolean

            Dim availableJobs As New List(Of Enums.Job)

            If (Me.AgendaItem IsNot Nothing) Then
                ' Some jobs offered in the Inbox are the CaseManagement edit jobs, so the same job
                ' value can be allowed in several folder types.
                Select Case Me.AgendaItem.FolderType
                    Case Enums.AgendaCommitteeChild.CaseManagement
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_TransferToInbox)
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_EditDocumentInOffice)
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia)
                        availableJobs.Add(Enums.Job.Agenda_Committees_CopyItemsToOtherCommittee)
                    Case Enums.AgendaCommitteeChild.Inbox
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_EditDocumentInOffice)
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia)
                        availableJobs.Add(Enums.Job.Agenda_Committees_CopyItemsToOtherCommittee)
                        availableJobs.Add(Enums.Job.Agenda_Inbox_TransferToCaseManagement)
                        availableJobs.Add(Enums.Job.Agenda_Agenda_EditDecisionDocumentInOffice)
                        availableJobs.Add(Enums.Job.Agenda_Agenda_EditDecisionDocumentInGartaNia)
                    Case Enums.AgendaCommitteeChild.Agenda
                        availableJobs.Add(Enums.Job.Agenda_Agenda_AtDesktop)
                        availableJobs.Add(Enums.Job.Agenda_Agenda_EnterDecisions)
                    Case Enums.AgendaCommitteeChild.MeetingMaterial
                        availableJobs.Add(Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia)
                End Select
            End If

            If availableJobs.Contains(job) Then Return True Else Return False

        End Function

        ''' <summary>
        ''' For a single document, "all selected documents are own items" and "any selected document
        ''' is an own item" mean the same thing, so one flag fills both parameters.
        ''' </summary>
        Public Function GetNeededAgendaPermissionsForJob(job As Enums.Job) As List(Of Enums.Function)

            Return GetNeededAgendaPermissionsForJob(job, Me.IsOwnAgendaItem, Me.IsOwnAgendaItem)

        End Function

        ''' <summary>
        ''' Collects the permissions a job needs in this document's agenda folder. The two flags
        ''' describe a whole selection. For example, a TransferToInbox job on a mixed selection (not
        ''' all own, some own) needs both the own and the others transfer permission, while a
        ''' selection with no own items needs only the others permission. A job that does not fit
        ''' the folder gives an empty list.
        ''' </summary>
        Public Function GetNeededAgendaPermissionsForJob(job As Enums.Job, areAllDocumentsOwnAgendaItems As Boolean, isAnyOwnAgendaItem As Boolean) As List(Of Enums.Function)

            Dim neededAgendaPermissions As New List(Of Enums.Function)

            If (Me.AgendaItem IsNot Nothing) Then
                Select Case Me.AgendaItem.FolderType
                    Case Enums.AgendaCommitteeChild.CaseManagement

                        ' When every selected document is the user's own, only the own-documents
                        ' transfer permission is required.
                        If (job = Enums.Job.Agenda_CaseManagement_TransferToInbox OrElse job = Enums.Job.Agenda_CaseManagement_EditDocumentInOffice OrElse job = Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia) Then
                            If (areAllDocumentsOwnAgendaItems = True) Then
                                neededAgendaPermissions.Add(Enums.Function.Agenda_CaseManagement_TransferOwnPublishedDocumentsToInbox)
                            Else
                                If (isAnyOwnAgendaItem = True) Then 'muss wenigstens one Document eine eigene Sitzungsvorlage sein
                                    neededAgendaPermissions.Add(Enums.Function.Agenda_CaseManagement_TransferOwnPublishedDocumentsToInbox)
                                End If
                                neededAgendaPermissions.Add(Enums.Function.Agenda_CaseManagement_TransferOthersPublishedDocumentsToInbox)
                            End If
                        End If

                        If (job = Enums.Job.Agenda_Committees_CopyItemsToOtherCommittee) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Committees_CopyItemsToOtherCommittee)
                        End If

                    Case Enums.AgendaCommitteeChild.Inbox
                        If (job = Enums.Job.Agenda_CaseManagement_EditDocumentInOffice OrElse job = Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia OrElse job = Enums.Job.Agenda_Inbox_TransferToCaseManagement) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Inbox_TransferPublishedDocuments)
                        End If

                        If (job = Enums.Job.Agenda_Committees_CopyItemsToOtherCommittee) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Committees_CopyItemsToOtherCommittee)
                        End If

                        If (job = Enums.Job.Agenda_Agenda_EditDecisionDocumentInOffice OrElse job = Enums.Job.Agenda_Agenda_EditDecisionDocumentInGartaNia) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Agenda_AgendaManager)
                        End If

                    Case Enums.AgendaCommitteeChild.Agenda
                        If (job = Enums.Job.Agenda_Agenda_AtDesktop) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Agenda_AgendaManager)
                        End If

                        If (job = Enums.Job.Agenda_Agenda_EnterDecisions) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
                        End If
                    ' Editing meeting material in the web editor needs both AgendaManager and the
                    ' decision permission, and both are added to the list.
                    Case Enums.AgendaCommitteeChild.MeetingMaterial
                        If (job = Enums.Job.Agenda_CaseManagement_EditDocumentInGartaNia) Then
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Agenda_AgendaManager)
                            neededAgendaPermissions.Add(Enums.Function.Agenda_Agenda_EnterDecisionsAndLockMinutes)
                        End If
                End Select
            Else
                'if the user comes from the offline-desktop, where we do not load the AgendaItem-Object for Documents
                'we require a default permission which every user have. 
                'if not the user cannot download and open the document
                neededAgendaPermissions.Add(Enums.Function.ForbiddenWithoutCheck)
            End If

            ' The list can be empty, for example for the Corrections folder or for a job the
            ' folder does not handle.
            Return neededAgendaPermissions
        End Function

        ''' <summary>
        ''' Prepares a decision document for an agenda item and does not save it. The new document
        ''' sits under the agenda item's document with FileId 0 and is checked out to the current
        ''' user. Its type, extension and creation path come from the template. The agenda item and
        ''' the template must not be Nothing, because both are read without checks.
        ''' </summary>
        Public Shared Function CreateDecisionDocument(provider As Provider, agendaItem As Agenda.AgendaItem, template As Document) As Document
            Dim doc As Document = Document.Create(provider)
            doc.ParentId = agendaItem.DocumentId
            doc.ParentType = Enums.NodeType.CaseManagement_Case
            doc.DocumentTypeId = template.DocumentTypeId
            doc.CheckOutToId = provider.UserId
            doc.DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
            ' Extension is copied so that later file naming through FixExtension has an extension
            ' to fall back on.
            doc.Extension = template.Extension 'need it later
            doc.DocumentDirection = Enums.DocumentDirection.None

            doc.FileId = 0
            doc.Type = Fundamentals.Enums.DocumentType.Agenda_DecisionDocument
            doc.TemplateId = template.Id
            doc.Template = template
            doc.Title = Label.GetLabel("@Agenda_DecisionOnX", agendaItem.Title)
            doc.CreationPath = template.CreationPath
            Return doc
        End Function

        ''' <summary>
        ''' Prepares an annotated copy for the original document and does not save it. Its extension
        ''' is always ".pdf", it has no template, and its document type id is taken from the
        ''' original. It is checked out to the current user.
        ''' </summary>
        Public Shared Function CreateAnnotatedDocument(provider As Provider, originalDocument As Document) As Document
            Dim annotatedDocument As Document = Document.Create(provider)
            annotatedDocument.ParentId = originalDocument.Id
            annotatedDocument.ParentType = Enums.NodeType.CaseManagement_Case
            annotatedDocument.DocumentTypeId = originalDocument.DocumentTypeId
            annotatedDocument.CheckOutToId = provider.UserId
            annotatedDocument.DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.Document
            annotatedDocument.Extension = ".pdf" 'need it later
            annotatedDocument.DocumentDirection = Enums.DocumentDirection.None

            annotatedDocument.FileId = 0
            annotatedDocument.Type = Fundamentals.Enums.DocumentType.AnnotatedDocument
            annotatedDocument.Title = Label.GetLabel("@General_AnnotationOnX", originalDocument.Title)
            Return annotatedDocument
        End Function
#End Region

        ''' <summary>
        ''' Acts only on documents that are not yet stored (Id 0 or below). A missing responsible
        ''' user becomes the current user even when a status already exists. A missing status is
        ''' filled through ApplyStatusSettings, whose result is returned. Every other case returns
        ''' False.
        ''' </summary>
        Public Shared Function SetPreDefinedStatusForNewDocument(provider As Provider, document As Document, actionType As Enums.ActionType) As Boolean
            If document.Id <= 0 Then

                'Da beim Anlegen von Dokumenten die rechte Console mit editierbaren Datum angezeigt wird, muss der neue Status und die neue verantwortliche Personen im doc gesetzt werden, sobald im System keine Default-Werte definiert sind:
                If document.Responsible = 0 Then
                    document.Responsible = provider.UserId
                End If
                If document.Status = 0 Then
                    Return ApplyStatusSettings(provider, document, actionType)
                End If
            End If
            Return False
        End Function

#Region " Distribution / Publication "

        ''' <summary>
        ''' All distribution arguments, including the recipients-file flag and the culture name, are
        ''' forwarded unchanged, and the document created by provider.Document is returned.
        ''' </summary>
        Public Shared Function CreateDistributionDocument(provider As Provider, documentId As Integer, contactId As Integer, documentRegistrationId As Integer, useRecipientsFile As Boolean, distributionFileId As Integer, distributionFolderName As String, cultureName As String) As Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CreateDistributionDocument(documentId, contactId, documentRegistrationId, useRecipientsFile, distributionFileId, distributionFolderName, cultureName)
        End Function

        ''' <summary>
        ''' The record id and table id identify the source for the signing distribution. They are
        ''' forwarded to provider.Document together with the target parent and node type.
        ''' </summary>
        Public Shared Function CreateSigningDistributionDocument(provider As Provider, documentId As Integer, recordId As Integer, tableId As Enums.TableId, distributionParentId As Integer, distributionNodeType As NodeType, distributionFolderName As String, cultureName As String) As Document
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CreateSigningDistributionDocument(documentId, recordId, tableId, distributionParentId, distributionNodeType, distributionFolderName, cultureName)
        End Function

        ''' <summary>
        ''' Returns the string produced by provider.Document for the preview. The page list and the
        ''' shipment options are passed through without checks.
        ''' </summary>
        Public Shared Function PreviewDistributionDocument(provider As Provider, documentId As Integer, recordId As Integer, tableId As Enums.TableId,
                                                           cultureName As String, homeDirectory As String,
                                                           options As Model.DigitalPost.Shipment.OptionsEnum, pages As GartaNiaObjectList(Of Integer)) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.PreviewDistributionDocument(documentId, recordId, tableId, cultureName, homeDirectory, options, pages)
        End Function

#End Region


        ''' <summary>
        ''' The Boolean result comes straight from provider.Document for this document id.
        ''' </summary>
        Public Shared Function CheckInLock(provider As Provider, documentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.CheckInLock(documentId)
        End Function

        ''' <summary>
        ''' Forwards the document id to provider.Document to release the check-in lock.
        ''' </summary>
        Public Shared Sub CheckInUnLock(provider As Provider, documentId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.Document.CheckInUnLock(documentId)
        End Sub

        ''' <summary>
        ''' The lock state is read through provider.Document. Unlike CheckInLock, this call is a
        ''' separate query for the state.
        ''' </summary>
        Public Shared Function GetCheckInLock(provider As Provider, documentId As Integer) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.GetCheckInLock(documentId)
        End Function

        ''' <summary>
        ''' Forwards the parent node type and id and returns the documents that provider.Document
        ''' loads for that parent.
        ''' </summary>
        Public Shared Function LoadTitlesByParent(provider As Provider, parentNodeType As GartaNia.Fundamentals.Enums.NodeType, parentId As Integer) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadTitlesByParent(parentNodeType, parentId)
        End Function

        ''' <summary>
        ''' All filters, including the loadCustomData flag, are forwarded unchanged to
        ''' provider.Document.
        ''' </summary>
        Public Shared Function LoadByNodeId(provider As Provider, nodeId As Integer, nodeTypeId As Integer, userId As Integer, statusId As Integer, loadCustomData As Boolean) As GartaNiaObjectList(Of Document)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.LoadByNodeId(nodeId, nodeTypeId, userId, statusId, loadCustomData)
        End Function

        ''' <summary>
        ''' Name, extension, file, parent and relative path are forwarded together, and the version
        ''' update information from provider.Document is returned.
        ''' </summary>
        Public Shared Function GetDocumentsInformationByName(provider As Provider, documentName As String, extension As String,
                                                             fileId As Integer,
                                                             parentNodeId As Integer, parentType As GartaNia.Fundamentals.Enums.NodeType, relativePath As String
                                                             ) As Model.DocumentImport.DocumentVersionUpdateInfo
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Document.GetDocumentsInformationByName(documentName, extension, fileId, parentNodeId, parentType, relativePath)
        End Function

        ''' <summary>
        ''' The check ignores case but needs the leading dot, unlike the daily mail check. For
        ''' example, ".PDF" returns True, "pdf" returns False, and images are not accepted.
        ''' </summary>
        Public Shared Function IsSigningSupportedDocumentExtension(extension As String) As Boolean
            If String.IsNullOrEmpty(extension) = True Then Return False
            If extension.ToLower() = ".pdf" Then Return True
            If extension.ToLower() = ".doc" Then Return True
            If extension.ToLower() = LetterMergeDocument_Extension Then Return True
            If extension.ToLower() = ".docm" Then Return True
            If extension.ToLower() = ".xls" Then Return True
            If extension.ToLower() = ".xlsx" Then Return True
            If extension.ToLower() = ExcelReferencedMacroDocument_Extension Then Return True
            If extension.ToLower() = ".xml" Then Return True
            Return False

        End Function


    End Class

End Namespace
