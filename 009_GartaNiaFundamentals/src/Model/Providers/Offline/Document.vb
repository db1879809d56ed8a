' Implements the document service of the offline provider as a thin pass-through. Each call reads
' SharedOnlineProvider and, when it is set, hands its arguments unchanged and in declaration order
' to SharedOnlineProvider.Document. That result is returned, and ByRef arguments flow back to the
' caller. When no shared online provider is set, four members (Save, GetDocumentContent, LoadById
' and LoadAllMarkedOfflineInFile) answer from the kept documents through KeptDocument,
' KeptDocuments and SaveKept, and most others throw NotImplementedException before doing any work.
' Some members throw without consulting SharedOnlineProvider at all, so they have no working path
' through this class. The class holds no state of its own, so the choice between online and
' offline is made again on every call.
Imports System.Runtime.InteropServices
Imports CommonEnums
Imports CommonClasses
Imports CommonClasses.Extensions
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports GartaNia.Application.Context

Namespace Model.Providers.Offline
#Region "Document"
    ''' <summary>
    ''' Offline document service. Every member hands the call to SharedOnlineProvider.Document;
    ''' without one, the documents taken offline (documents.xml of the offline folder, Document.Kept.vb)
    ''' are loaded, listed, saved and their content read there, and any other member throws
    ''' NotImplementedException.
    ''' </summary>
    Partial Public Class Document
        Inherits Providers.Document

#Region "vars"


#End Region

#Region "properies"

        ''' <summary>
        ''' Reads the base class's Provider as the offline Provider type. CType is a checked
        ''' conversion, so if Me.Provider holds an instance of some other provider type, reading
        ''' this property throws InvalidCastException instead of returning Nothing.
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return CType(Me.Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Passes the provider straight to the base Providers.Document constructor and sets up
        ''' nothing else, so the instance is ready once the base constructor returns.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Overridden interface"

        ''' <summary>
        ''' Copy takes ten parameters, and all ten, including the optional ones with their defaults,
        ''' reach the online Copy in the same order. For example, omitting setOffline forwards True
        ''' and omitting emailGroupType forwards EmailGroupType.Undefined. The Integer result is
        ''' returned untouched.
        ''' </summary>
        Public Overrides Function Copy(ByVal documentId As Integer,
                                       ByVal destinationId As Integer, ByVal destinationNodeType As NodeType, ByVal cultureName As String, ByVal withMerge As Boolean, Optional ByVal sourcePath As String = "",
                                       Optional ByVal newName As String = "", Optional ByVal setOffline As Boolean = True, Optional ByVal convertToPdf As Boolean = False,
                                       Optional ByVal emailGroupType As EmailGroupType = EmailGroupType.Undefined) As Integer
            ' A shared online provider takes precedence even though this is the offline provider
            ' class. When one is set, the online result is returned and no kept document is
            ' consulted for this call.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.Copy(documentId, destinationId, destinationNodeType, cultureName, withMerge, sourcePath, newName, setOffline, convertToPdf, emailGroupType)
            Else
                ' The exception is raised before anything else runs, so on the offline path no
                ' destination, name or culture value is read or changed.
                Throw New NotImplementedException("Offline provider shouldn't call Copy method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards its four arguments in order, and the Integer result comes only from the online
        ''' CopyTemplate. Offline there is no kept-document substitute, so callers get the exception
        ''' instead of a value.
        ''' </summary>
        Public Overrides Function CopyTemplate(ByVal documentId As Integer, ByVal destinationId As Integer, ByVal destinationNodeType As NodeType, ByVal newName As String) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CopyTemplate(documentId, destinationId, destinationNodeType, newName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyTemplate method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Both lists are ByRef and are handed on ByRef, so whatever the online provider puts into
        ''' them, or assigns in their place, is what the caller sees afterwards. On the offline path
        ''' both lists stay exactly as passed, because the throw comes first.
        ''' </summary>
        Public Overrides Function EmptyRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.EmptyRecycleBin(pathListForDelete, pathListForMove)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call EmptyRecycleBin method for this object type")
            End If
        End Function

        ''' <summary>
        ''' This overload takes a user and a document instead of two lists. Only pathListForDelete
        ''' is ByRef here, and it flows back from the online provider in the same way as in the
        ''' two-list overload.
        ''' </summary>
        Public Overrides Function EmptyRecycleBin(ByVal userId As Integer, ByVal documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.EmptyRecycleBin(userId, documentId, pathListForDelete)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call EmptyRecycleBin method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes the same three values as the user/document EmptyRecycleBin overload, and
        ''' pathListForDelete again returns through ByRef. The Boolean result is whatever the online
        ''' provider reports.
        ''' </summary>
        Public Overrides Function GetPathListOnEmptyRecycleBin(ByVal userId As Integer, ByVal documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetPathListOnEmptyRecycleBin(userId, documentId, pathListForDelete)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetPathListOnEmptyRecycleBin method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Has the same two-list ByRef shape as the first EmptyRecycleBin overload but calls the
        ''' online EmptyTemplateRecycleBin. Both lists come back from that call, or stay untouched
        ''' when the method throws offline.
        ''' </summary>
        Public Overrides Function EmptyTemplateRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.EmptyTemplateRecycleBin(pathListForDelete, pathListForMove)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call EmptyTemplateRecycleBin method for this object type")
            End If
        End Function

        ''' <summary>
        ''' parentId defaults to 0 and parentType to Nothing, which for an enum is its zero value.
        ''' Both defaults are forwarded as they are, so any special meaning of 0 is decided by the
        ''' online provider, not here.
        ''' </summary>
        Public Overrides Function RestoreDocument(ByVal documentId As Integer, Optional parentId As Integer = 0, Optional parentType As NodeType = Nothing) As Boolean

            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.RestoreDocument(documentId, parentId, parentType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call RestoreDocument method for this object type")
            End If
        End Function

        ''' <summary>
        ''' document is ByRef. If the online Save assigns a new instance, that assignment flows back
        ''' to the caller. Offline, the document taken offline is saved in the offline folder.
        ''' </summary>
        Public Overrides Function Save(ByRef document As GartaNia.Fundamentals.Model.Document, ByVal isPartSave As Boolean, ByVal isTaxonomySave As Boolean, ByVal isKeywordSave As Boolean, ByVal discardAnotherUserChanges As Boolean,
                                       Optional ByVal docsOpenSave As Boolean = False, Optional ByVal skipCheckOut As Boolean = False, Optional ByVal logAction As Boolean = True, Optional ByVal userId As Integer = Integer.MinValue, Optional runOnDocumentUpdatedWorkflow As Boolean = True,
                                       Optional logActionDocumentWasCreatedFromTemplate As Boolean = False, Optional isDailyMailSave As Boolean = False,
                                       Optional copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile = Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy,
                                       Optional callerSource As CallerSource = CallerSource.General) As Integer
            ' Forwards all fourteen arguments in order. userId defaults to Integer.MinValue and is
            ' passed on unchanged, so the online provider, not this class, decides what that
            ' default means.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.Save(document, isPartSave, isTaxonomySave, isKeywordSave, discardAnotherUserChanges, docsOpenSave, skipCheckOut, logAction, userId, runOnDocumentUpdatedWorkflow, logActionDocumentWasCreatedFromTemplate, isDailyMailSave, copyPartsToParentFile, callerSource)
            Else
                ' Offline, only the document reaches SaveKept, and every flag, userId,
                ' copyPartsToParentFile and callerSource is ignored. A call with logAction False
                ' therefore behaves the same as one with True. The Integer returned is SaveKept's
                ' result.
                Return SaveKept(document)
            End If
        End Function

        ''' <summary>
        ''' As a Sub there is no result to pass back. Offline, the thrown exception is the only
        ''' effect.
        ''' </summary>
        Public Overrides Sub UpdateMRU(ByVal userId As Integer, ByVal recordId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.UpdateMRU(userId, recordId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UpdateMRU method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Takes only a document id, so any user context is supplied by the online provider.
        ''' Compare MarkDocumentAsViewedByUser, which forwards an explicit userId.
        ''' </summary>
        Public Overrides Sub MarkDocumentAsViewed(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.MarkDocumentAsViewed(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call MarkDocumentAsViewed method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' The explicit-user variant passes documentId and userId through in that order.
        ''' </summary>
        Public Overrides Sub MarkDocumentAsViewedByUser(ByVal documentId As Integer, ByVal userId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.MarkDocumentAsViewedByUser(documentId, userId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call MarkDocumentAsViewedByUser method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Returns the byte array produced by the online provider; offline, the content kept with the
        ''' document taken offline (its CheckOutPath).
        ''' </summary>
        Public Overrides Function GetDocumentContent(ByVal documentId As Integer) As Byte()
            ' With a shared online provider, the bytes come entirely from the online
            ' GetDocumentContent, and the kept copy on disk is not read even if it exists.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentContent(documentId)
            Else
                ' KeptDocument(documentId) is evaluated first and its CheckOutPath read.
                ' File.ReadAllBytes then loads the whole file into one array, so a large file is
                ' held in memory in full. A missing or locked file surfaces as the usual IO
                ' exception from ReadAllBytes rather than NotImplementedException.
                Return IO.File.ReadAllBytes(KeptDocument(documentId).CheckOutPath)
            End If
        End Function

        ''' <summary>
        ''' Keyed by an image name string rather than a document id, and the name is forwarded
        ''' unaltered. Offline there is no local lookup by name.
        ''' </summary>
        Public Overrides Function GetDocumentImage(ByVal ImageName As String) As Byte()
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentImage(ImageName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentImage method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The logAction flag has no default here, so every caller must state it, and it is
        ''' forwarded to the online GetSearchDataById as given.
        ''' </summary>
        Public Overrides Function GetSearchDataById(ByVal documentId As Integer, logAction As Boolean) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetSearchDataById(documentId, logAction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetSearchDataById method for this object type")
            End If
        End Function

        ''' <summary>
        ''' pathesDelimiter is forwarded unchanged, so the separator used in the returned string is
        ''' whatever the caller passed, as applied by the online provider.
        ''' </summary>
        Public Overrides Function GetDocumentImageDataPath(ByVal documentId As Integer, pathesDelimiter As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentImageDataPath(documentId, pathesDelimiter)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentImageDataPath method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes only the document id, with no logAction flag, unlike GetSearchDataById. The
        ''' returned string is passed through as is.
        ''' </summary>
        Public Overrides Function GetSearchDataCompleteById(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetSearchDataCompleteById(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetSearchDataCompleteById method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Keyed by a number string, with loadAlways defaulting to False. Offline there is no
        ''' search of the kept documents by number, even though LoadById has a kept-document
        ''' fallback.
        ''' </summary>
        Public Overrides Function LoadDocumentsByNumber(ByVal number As String, Optional ByVal loadAlways As Boolean = False) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentsByNumber(number, loadAlways)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentsByNumber method for this object type")
            End If
        End Function

        ''' <summary>
        ''' A separate member from LoadDocumentsByNumber: here loadAlways is required and a userId
        ''' is added, and all three are forwarded in order.
        ''' </summary>
        Public Overrides Function LoadDocumentByNumber(ByVal number As String, ByVal loadAlways As Boolean, userId As Integer) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentByNumber(number, loadAlways, userId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentsByNumber method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards all eight arguments to the online LoadById, so the flags shape the online
        ''' result only.
        ''' </summary>
        Public Overrides Function LoadById(ByVal documentId As Integer, ByVal isLoadParts As Boolean, Optional ByVal logViewProperties As Boolean = False, Optional ByVal logViewContent As Boolean = False, Optional ByVal loadAllProperties As Boolean = False, Optional ByVal loadMailList As Boolean = False, Optional loadKeyWords As Boolean = False, Optional loadConversations As Boolean = False) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadById(documentId, isLoadParts, logViewProperties, logViewContent, loadAllProperties, loadMailList, loadKeyWords, loadConversations)
            Else
                ' Offline, the seven flags (isLoadParts, logViewProperties, logViewContent,
                ' loadAllProperties, loadMailList, loadKeyWords, loadConversations) are ignored,
                ' and the document is whatever KeptDocument returns for the id. No view is logged
                ' on this path.
                Return KeptDocument(documentId)
            End If
        End Function


        ''' <summary>
        ''' Unlike LoadById, there is no kept-document fallback here, so offline callers wanting a
        ''' kept document must use LoadById instead.
        ''' </summary>
        Public Overrides Function LoadByIdWithSearchData(ByVal documentId As Integer) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByIdWithSearchData(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByIdWithSearchData method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards documentStoreId and returns the online list object itself, without wrapping or
        ''' copying it.
        ''' </summary>
        Public Overrides Function LoadWordDocuments(documentStoreId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadWordDocuments(documentStoreId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadWordDocuments method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Keyed by documentVersionId rather than documentId. The errorMessage string is forwarded
        ''' as given, including when it is empty or Nothing.
        ''' </summary>
        Public Overrides Sub SavedHtml(ByVal documentVersionId As Integer, ByVal errorMessage As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SavedHtml(documentVersionId, errorMessage)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SavedHtml method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Same shape as SavedHtml: a version id plus an error message, both forwarded unchanged to
        ''' the online SavedPdf.
        ''' </summary>
        Public Overrides Sub SavedPdf(ByVal documentVersionId As Integer, ByVal errorMessage As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SavedPdf(documentVersionId, errorMessage)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SavedPdf method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Forwards six arguments and returns the online result. Offline this member sets no
        ''' CheckOutPath, so GetDocumentContent's offline branch can only read a CheckOutPath that
        ''' the kept document already has.
        ''' </summary>
        Public Overrides Function CheckOut(ByVal documentId As Integer, ByVal userId As Integer,
                                           ByVal checkOutPath As String, ByVal cultureName As String, ByVal entryData As String, ByVal homeDirectoryPath As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckOut(documentId, userId, checkOutPath, cultureName, entryData, homeDirectoryPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckOut method for this object type")
            End If
        End Function

        ''' <summary>
        ''' A Sub taking the document, the user and the path, forwarded in that order. Nothing is
        ''' recorded offline.
        ''' </summary>
        Public Overrides Sub SaveCheckOutInfo(documentId As Integer, userId As Integer, checkOutPath As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SaveCheckOutInfo(documentId, userId, checkOutPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckOut method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Differs from SaveCheckOutInfo only in having no userId. Both arguments are forwarded
        ''' unchanged.
        ''' </summary>
        Public Overrides Sub SaveCheckOutPath(documentId As Integer, checkOutPath As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SaveCheckOutPath(documentId, checkOutPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckOut method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Passes both the id and a document object, so the online provider receives both as the
        ''' caller supplied them. isSilentUndoCheckOut defaults to False.
        ''' </summary>
        Public Overrides Sub UndoCheckOut(ByVal documentId As Integer, ByVal document As Fundamentals.Model.Document, Optional isSilentUndoCheckOut As Boolean = False)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.UndoCheckOut(documentId, document, isSilentUndoCheckOut)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UndoCheckOut method for this object type")
            End If
        End Sub


        ''' <summary>
        ''' logAction defaults to True and is forwarded. The Boolean result comes only from the
        ''' online provider, so offline there is no result, only the exception.
        ''' </summary>
        Public Overrides Function Delete(ByVal documentId As Integer, Optional ByVal logAction As Boolean = True) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.Delete(documentId, logAction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Function

        ''' <summary>
        ''' pathListForMove is ByRef and travels on ByRef, so any list the online provider builds or
        ''' replaces comes back to the caller. logAction is optional and defaults to True.
        ''' </summary>
        Public Overrides Function Delete_Permanently(ByVal documentId As Integer, ByRef pathListForMove As GartaNiaObjectList(Of String), Optional ByVal logAction As Boolean = True) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.Delete_Permanently(documentId, pathListForMove, logAction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete_Permanently for this object type")
            End If
        End Function

        ''' <summary>
        ''' feedBackMessages and prev_pathToThumbnail are ByRef and handed on ByRef, so the online
        ''' provider's values return to the caller. Because prev_pathToThumbnail is an optional
        ''' ByRef, a caller that omits it gets a temporary variable from VB, and whatever the online
        ''' provider writes there is discarded.
        ''' </summary>
        Public Overrides Function CheckIn(ByVal documentVersion As Fundamentals.Model.DocumentVersion, ByVal documentId As Integer, ByVal comment As String, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean, ByVal cultureName As String, ByVal logActionId As Enums.DocumentVersionLogAction, ByVal docsOpen As Boolean, ByVal userId As Integer, ByVal logActionType As Fundamentals.Model.Log.LogEntry.ActionType, ByVal setlastEditedDate As Boolean, ByVal pathToThumbnail As String, ByVal setCurrentPublished As Boolean, ByVal lastEditedDate As Date, ByVal publishedDate As Date, ByVal skipChangingLastEditedPublished As Boolean, ByVal newStatusId As Integer, ByVal homeDirectoryPath As String, ByRef feedBackMessages As String, Optional contentPath As String = "", Optional isSilentCheckin As Boolean = False, Optional ByRef prev_pathToThumbnail As String = "") As Integer


            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckIn(documentVersion, documentId, comment, actionType, keepDocumentCheckedOut, cultureName, logActionId, docsOpen, userId, logActionType, setlastEditedDate, pathToThumbnail, setCurrentPublished, lastEditedDate, publishedDate, skipChangingLastEditedPublished,
                                                             newStatusId, homeDirectoryPath, feedBackMessages, contentPath, isSilentCheckin, prev_pathToThumbnail)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckIn method for this object type")
            End If


        End Function

        ''' <summary>
        ''' This CheckIn overload takes thirteen values and no ByRef parameters, so nothing comes
        ''' back except the Integer. It is chosen over the other overload by its checkOutPath and
        ''' updateMRU parameters.
        ''' </summary>
        Public Overrides Function CheckIn(ByVal documentVersion As Fundamentals.Model.DocumentVersion, ByVal documentId As Integer, ByVal comment As String, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean,
                                          ByVal checkOutPath As String, ByVal cultureName As String, ByVal logActionId As Enums.DocumentVersionLogAction, ByVal updateMRU As Boolean, ByVal skipMerge As Boolean, ByVal resizeImage As Boolean, Optional ByVal contentPath As String = "",
                                          Optional ByVal implementMSOPproperties As Boolean = False) As Integer

            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckIn(documentVersion, documentId, comment, actionType, keepDocumentCheckedOut,
                                                             checkOutPath, cultureName, logActionId, updateMRU, skipMerge, resizeImage, contentPath, implementMSOPproperties)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckIn method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Forwards documentId, userId and logActionId in order and returns the online Integer
        ''' unchanged.
        ''' </summary>
        Public Overrides Function PublishByUser(ByVal documentId As Integer, ByVal userId As Integer, ByVal logActionId As Enums.DocumentVersionLogAction) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.PublishByUser(documentId, userId, logActionId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call PublishByUser method for this object type")
            End If
        End Function

        ''' <summary>
        ''' updateRecentlyUsed has no default and is forwarded as given. The returned document is
        ''' the online provider's object, not a kept one.
        ''' </summary>
        Public Overrides Function ShowDraftVersion(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowDraftVersion(documentId, updateRecentlyUsed)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowDraftVersion method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Adds a pathType argument beyond ShowDraftVersion's shape, and all three are forwarded
        ''' unchanged.
        ''' </summary>
        Public Overrides Function ShowActiveVersion(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean, pathType As Fundamentals.Model.Document.PathType) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowActiveVersion(documentId, updateRecentlyUsed, pathType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowActiveVersion method for this object type")
            End If
        End Function

        ''' <summary>
        ''' destinationPath is handed to the online CopyActiveVersion unchanged. Offline, nothing is
        ''' written to that path.
        ''' </summary>
        Public Overrides Sub CopyActiveVersion(ByVal documentId As Integer, destinationPath As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.CopyActiveVersion(documentId, destinationPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyActiveVersion method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Throws even when SharedOnlineProvider is set, so unlike CopyActiveVersion this member
        ''' never reaches the online provider.
        ''' </summary>
        Public Overrides Sub CopyLatestVersion(ByVal documentId As Integer, destinationPath As String)
            Throw New NotImplementedException("Offline provider shouldn't call CopyLatestVersion method for this object type")
        End Sub

        ''' <summary>
        ''' Takes only the id and returns the online provider's document, with no offline
        ''' substitute.
        ''' </summary>
        Public Overrides Function CopyActiveVersionToReadOnly(ByVal documentId As Integer) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CopyActiveVersionToReadOnly(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyActiveVersionToReadOnly method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same two-argument shape as ShowActiveVersionAsTif, and the returned document is the
        ''' online result as is.
        ''' </summary>
        Public Overrides Function ShowActiveVersionAsPdf(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowActiveVersionAsPdf(documentId, updateRecentlyUsed)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowActiveVersionAsPdf method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Mirrors ShowActiveVersionAsPdf, forwarding documentId and updateRecentlyUsed to the
        ''' online ShowActiveVersionAsTif.
        ''' </summary>
        Public Overrides Function ShowActiveVersionAsTif(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowActiveVersionAsTif(documentId, updateRecentlyUsed)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowActiveVersionAsTif method for this object type")
            End If
        End Function

        ''' <summary>
        ''' versionId picks the version. logAction and ignoreNamingTags both default to False and
        ''' are forwarded as given.
        ''' </summary>
        Public Overrides Function ShowSpecificVersion(ByVal documentId As Integer, ByVal versionId As Integer, Optional ByVal logAction As Boolean = False, Optional ignoreNamingTags As Boolean = False) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowSpecificVersion(documentId, versionId, logAction, ignoreNamingTags)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowSpecificVersion method for this object type")
            End If
        End Function


        ''' <summary>
        ''' document and feedBackMessages are ByRef and passed on ByRef, so an instance the online
        ''' provider assigns, or messages it writes, reach the caller alongside the returned
        ''' document. Offline, both stay as passed.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedFile(ByRef document As Fundamentals.Model.Document,
                    ByVal uploadFileName As String, ByVal createDocumentPrerequisites As Enums.CreateDocumentPrerequisites, ByVal cultureName As String,
                    ByVal createType As Enums.CreateDocumentType, ByVal importToMailList As Boolean, ByVal ownCreatedDate As Boolean,
                    ByVal customVersionMinor As Integer, ByVal customVersionMajor As Integer, ByVal resizeImage As Boolean, ByRef feedBackMessages As String,
                    ByVal copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile, ByVal notUpdateMRU As Boolean,
                    ByVal notDeleteSourceFile As Boolean) As Fundamentals.Model.Document
            ' All fourteen arguments are forwarded in declaration order, including the two ByRef
            ' ones, so ByRef semantics are kept through this wrapper.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentFromUploadedFile(document, uploadFileName, createDocumentPrerequisites, cultureName,
                createType, importToMailList, ownCreatedDate, customVersionMinor, customVersionMajor, resizeImage, feedBackMessages, copyPartsToParentFile, notUpdateMRU, notDeleteSourceFile)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateDocumentFromUploadedFile method for this object type")
            End If
        End Function

        ''' <summary>
        ''' document is ByVal here, unlike CreateDocumentFromUploadedFile, so a new instance
        ''' assigned by the online provider does not replace the caller's variable. Only the
        ''' returned document carries it back.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedInOutlookFile(ByVal document As Fundamentals.Model.Document, ByVal uploadFileName As String, ByVal key As String,
                                                                          ByVal cultureName As String, ByVal starttWF As Boolean, ByVal resizeImage As Boolean,
                                                                          ByVal copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentFromUploadedInOutlookFile(document, uploadFileName, key, cultureName, starttWF, resizeImage, copyPartsToParentFile)
            Else
                Throw New NotImplementedException("Offline provider should not call CreateDocumentFromUploadedInOutlookFile")
            End If
        End Function

        ''' <summary>
        ''' Also ByVal for document. The nine arguments, including keepCheckedOut,
        ''' createDocumentType and description, are forwarded in order.
        ''' </summary>
        Public Overrides Function CreateDocumentFromUploadedOfficeFile(ByVal document As Fundamentals.Model.Document, ByVal uploadFileName As String, ByVal key As String,
                                                                       ByVal cultureName As String, ByVal starttWF As Boolean,
                                                                       ByVal copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile,
                                                                       ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, ByVal description As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentFromUploadedOfficeFile(document, uploadFileName, key, cultureName, starttWF, copyPartsToParentFile, keepCheckedOut, createDocumentType, description)
            Else
                Throw New NotImplementedException("Offline provider should not call CreateDocumentFromUploadedOfficeFile")
            End If

        End Function

        ''' <summary>
        ''' document is ByRef, so the caller can receive a replaced instance both through the
        ''' argument and through the return value, and the two may differ.
        ''' </summary>
        Public Overrides Function CreateExternalDocumentLink(ByRef document As Fundamentals.Model.Document, ByVal cultureName As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateExternalDocumentLink(document, cultureName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateExternalDocumentLink method for this object type")
            End If

        End Function

        ''' <summary>
        ''' Forwards nine arguments, including the address, email and phone objects and the
        ''' recordId/tableId pair, unchanged, including when any of them is Nothing.
        ''' </summary>
        Public Overrides Function CreateDocumentFromTemplate(ByVal document As Fundamentals.Model.Document, ByVal address As Fundamentals.Model.Users.Address, ByVal emailAddress As Fundamentals.Model.Users.EmailAddress, ByVal phone As Fundamentals.Model.Users.Phone, ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal cultureName As String, ByVal userTemplate As String, ByVal copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentFromTemplate(document, address, emailAddress, phone, recordId, tableId, cultureName, userTemplate, copyPartsToParentFile)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateDocumentFromTemplate method for this object type")
            End If
        End Function

        ''' <summary>
        ''' notUpdateMRU is forwarded as given, and the online provider decides what happens to the
        ''' MRU.
        ''' </summary>
        Public Overrides Function CreateDocumentRegistration(ByVal document As Fundamentals.Model.Document, ByVal cultureName As String, ByVal notUpdateMRU As Boolean) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentRegistration(document, cultureName, notUpdateMRU)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateDocumentRegistration method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Two arguments forwarded in order, and the online document is returned. Offline this
        ''' throws.
        ''' </summary>
        Public Overrides Function CreateDocumentFromTemplateReference(document As Fundamentals.Model.Document, cultureName As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentFromTemplateReference(document, cultureName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateDocumentFromTemplateReference method for this object type")
            End If
        End Function

        ''' <summary>
        ''' document is ByRef, so the online provider's instance flows back as well as being
        ''' returned. destinationFileName and createType are forwarded unchanged.
        ''' </summary>
        Public Overrides Function CreateTemplate(ByRef document As Fundamentals.Model.Document, ByVal destinationFileName As String, ByVal createType As Enums.CreateDocumentType) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateTemplate(document, destinationFileName, createType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateTemplate method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The Boolean answer comes only from the online provider. Offline there is no false
        ''' default; the call throws.
        ''' </summary>
        Public Overrides Function InUse(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.InUse(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same single-id shape as InUse, and the answer is the online provider's Boolean.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInFileTypes(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsTemplateUsedInFileTypes(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsTemplateUsedInFileTypes method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Single-id Boolean query forwarded to the online IsTemplateUsedInAgendaCommittee, and
        ''' offline it throws rather than answering False.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInAgendaCommittee(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsTemplateUsedInAgendaCommittee(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsTemplateUsedInAgendaCommittee method for this object type")
            End If
        End Function

        ''' <summary>
        ''' idList is a single string, and how it is split into ids is left to the online provider.
        ''' logViewContent defaults to False.
        ''' </summary>
        Public Overrides Function LoadListFromIdList(ByVal idList As String, Optional ByVal logViewContent As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadListFromIdList(idList, logViewContent)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadListFromIdList method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Keyed by fileId like LoadAllMarkedOfflineInFile, but with no kept-document fallback, so
        ''' offline only the marked-offline list is available.
        ''' </summary>
        Public Overrides Function LoadAllOnlineDocumentsInFile(ByVal fileId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadAllOnlineDocumentsInFile(fileId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadAllOnlineDocumentsInFile method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The list of documents marked offline is read from the online provider; offline, from the
        ''' documents taken offline.
        ''' </summary>
        Public Overrides Function LoadAllMarkedOfflineInFile(ByVal fileId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            ' With a shared online provider, the marked list comes from the online provider, even
            ' if kept documents for the same file exist locally.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadAllMarkedOfflineInFile(fileId)
            Else
                ' Filters the kept documents by FileId and wraps the matches in a new list. For
                ' example, with kept FileIds 7, 7 and 9 and fileId 7, the result holds two
                ' documents; with no match it is an empty list, not Nothing.
                Return New GartaNiaObjectList(Of Fundamentals.Model.Document)(KeptDocuments().Where(Function(d) d.FileId = fileId))
            End If
        End Function

        ''' <summary>
        ''' The single-id ExistsInDocumentStore overload forwards only documentId.
        ''' </summary>
        Public Overrides Function ExistsInDocumentStore(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ExistsInDocumentStore(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ExistsInDocumentStore method for this object type")
            End If
        End Function

        ''' <summary>
        ''' This overload checks by documentStoreId plus a url string, both forwarded as given.
        ''' Offline, neither overload answers.
        ''' </summary>
        Public Overrides Function ExistsInDocumentStore(ByVal documentStoreId As Integer, ByVal url As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ExistsInDocumentStore(documentStoreId, url)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ExistsInDocumentStore method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes no arguments and returns the online provider's string array as is, with no
        ''' empty-array default offline.
        ''' </summary>
        Public Overrides Function LoadUserEntryIds() As String()
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadUserEntryIds()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadUserEntryIds method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards parentId and returns the online list. Offline, no list is built from kept
        ''' documents.
        ''' </summary>
        Public Overrides Function LoadDocumentListByParentId(ByVal parentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentListByParentId(parentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentListByParentId method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Returns an Integer, not a Boolean. Its value is the online provider's, passed through
        ''' unchanged.
        ''' </summary>
        Public Overrides Function ExistDocumentByEntryId(ByVal entryId As String) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ExistDocumentByEntryId(entryId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ExistDocumentByEntryId method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Single-id Boolean query. The answer exists only online.
        ''' </summary>
        Public Overrides Function IsCreatedInDocumentStore(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsCreatedInDocumentStore(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsCreatedInDocumentStore method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards all seven arguments, including offlineState, so any change to a document's
        ''' offline state through a move is made by the online provider. This class updates no kept
        ''' document here.
        ''' </summary>
        Public Overrides Sub Move(ByVal moveDocumentId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType, ByVal mergeActionType As Enums.ActionType, ByVal cultureName As String, ByVal offlineState As Enums.OfflineState, ByVal emailGroupType As Enums.EmailGroupType)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.Move(moveDocumentId, moveToId, moveToNodeType, mergeActionType, cultureName, offlineState, emailGroupType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Move method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Takes the template id, the target id and the target node type, in that order, unchanged.
        ''' </summary>
        Public Overrides Sub MoveTemplate(ByVal moveTemplateId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As Enums.NodeType)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.MoveTemplate(moveTemplateId, moveToId, moveToNodeType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call MoveTemplate method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Returns the online count unchanged. Offline there is no zero default; it throws.
        ''' </summary>
        Public Overrides Function GetAttachmentCount(ByVal documentId As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetAttachmentCount(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetAttachmentCounte method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Returns an Integer rather than a Boolean, and the value is passed through from the
        ''' online IsDeleted without reinterpretation.
        ''' </summary>
        Public Overrides Function IsDeleted(ByVal documentId As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsDeleted(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsDeleted method for this object type")
            End If
        End Function

        ''' <summary>
        ''' idListString carries several ids in one string. The single Integer returned is the
        ''' online provider's, unchanged.
        ''' </summary>
        Public Overrides Function IsDeletedMultiple(ByVal idListString As String) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsDeletedMultiple(idListString)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsDeletedMultiple method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards the file number and checkbox name strings as given and returns the online list.
        ''' </summary>
        Public Overrides Function GetDocumentsByCheckBox(ByVal FileNumber As String, ByVal CheckBoxName As String) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentsByCheckBox(FileNumber, CheckBoxName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentsByCheckBox method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentsIds is one string forwarded unchanged. As a Sub, only the online side effect
        ''' remains.
        ''' </summary>
        Public Overrides Sub UpdateAllMarkedInLIst(ByVal documentsIds As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.UpdateAllMarkedInLIst(documentsIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UpdateAllMarkedInLIst method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' checkPermissions is required and forwarded, so permission filtering happens only in the
        ''' online provider.
        ''' </summary>
        Public Overrides Function LoadTemplatesByParentId(ByVal templateFolderId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadTemplatesByParentId(templateFolderId, checkPermissions)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadTemplatesByParentId method for this object type")
            End If
        End Function

        ''' <summary>
        ''' fileTypeId and checkPermission are forwarded in order, and the online list is returned
        ''' as is.
        ''' </summary>
        Public Overrides Function LoadReportTemplatesByFileTypeId(ByVal fileTypeId As Integer, ByVal checkPermission As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadReportTemplatesByFileTypeId(fileTypeId, checkPermission)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadReportTemplatesByFileTypeId method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same argument shape as LoadReportTemplatesByFileTypeId but calls the online
        ''' LoadRelatedTemplatesByFileTypeId.
        ''' </summary>
        Public Overrides Function LoadRelatedTemplatesByFileTypeId(ByVal fileTypeId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadRelatedTemplatesByFileTypeId(fileTypeId, checkPermissions)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadRelatedTemplatesByFileTypeId method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Keyed by a parent id and node type, with loadOnlyDocx forwarded as given.
        ''' </summary>
        Public Overrides Function LoadRelatedTemplates(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadRelatedTemplates(parentId, parentType, loadOnlyDocx)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadRelatedTemplates method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes no arguments, and the whole list comes from the online provider.
        ''' </summary>
        Public Overrides Function LoadAllRelatedTemplates() As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadAllRelatedTemplates()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadAllRelatedTemplates method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Returns the online dictionary, mapping each document to its TemplateLoadType, without
        ''' copying or reshaping it.
        ''' </summary>
        Public Overrides Function LoadFavouriteTemplates(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaDictionary(Of Fundamentals.Model.Document, Fundamentals.Model.Document.TemplateLoadType)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadFavouriteTemplates(parentId, parentType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadFavouriteTemplates method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The Integer count comes from the online provider for the given fileTypeId.
        ''' </summary>
        Public Overrides Function CheckNumberOfReportTemplateAvailableForUser(ByVal fileTypeId As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckNumberOfReportTemplateAvailableForUser(fileTypeId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckNumberOfReportTemplateAvailableForUser method for this object type")
            End If
        End Function

        ''' <summary>
        ''' All six search arguments, including extensionFilterString and the node id/type pair, are
        ''' forwarded unchanged.
        ''' </summary>
        Public Overrides Function LoadByTitle(ByVal searchFor As String, ByVal templateOnly As Boolean, ByVal loadOnlyDocx As Boolean, ByVal extensionFilterString As String, ByVal nodeId As Integer, ByVal nodeType As Enums.NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByTitle(searchFor, templateOnly, loadOnlyDocx, extensionFilterString, nodeId, nodeType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByTitle method for this object type")
            End If
        End Function

        ''' <summary>
        ''' HDPath and DSContentPath are forwarded as given, and the returned string is the online
        ''' provider's.
        ''' </summary>
        Public Overrides Function SavePDFForVersion(ByVal documentId As Integer, ByVal HDPath As String, ByVal DSContentPath As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.SavePDFForVersion(documentId, HDPath, DSContentPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SavePDFForVersion method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Two-argument form taking documentId and HDPath, passed through in order.
        ''' </summary>
        Public Overrides Function GetPDFForVersion(ByVal documentId As Integer, ByVal HDPath As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetPDFForVersion(documentId, HDPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetPDFForVersion method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes only documentId. The path string returned is produced online.
        ''' </summary>
        Public Overrides Function GetPDFForVersionDSPath(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetPDFForVersionDSPath(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetPDFForVersionDSPath method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Boolean query answered only by the online provider.
        ''' </summary>
        Public Overrides Function IsConvertedToPdf(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsConvertedToPdf(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsConvertedToPdf method for this object type")
            End If
        End Function


        ''' <summary>
        ''' documentListId is a list of DocumentKey values. It and destinationFileName are
        ''' forwarded, and the string result comes back unchanged.
        ''' </summary>
        Public Overrides Function ArchiveToZip(ByVal documentListId As GartaNiaObjectList(Of Fundamentals.Model.DocumentKey), ByVal destinationFileName As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ArchiveToZip(documentListId, destinationFileName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ArchiveToZip method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards the document object and the target path, and returns the online string as is.
        ''' </summary>
        Public Overrides Function ConvertToOffice2007(document As Fundamentals.Model.Document, pathToConvertedDocument As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ConvertToOffice2007(document, pathToConvertedDocument)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ConvertToOffice2007 method for this object type")
            End If
        End Function

        ''' <summary>
        ''' startLastEditedDate is a DateTime forwarded unchanged, together with the parent pair and
        ''' the selectOnlyConvertibleToOffice2007 flag.
        ''' </summary>
        Public Overrides Function LoadDocumentsByParent(parentId As Integer, parentType As Enums.NodeType, selectOnlyConvertibleToOffice2007 As Boolean, startLastEditedDate As DateTime) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentsByParent(parentId, parentType, selectOnlyConvertibleToOffice2007, startLastEditedDate)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentsByParent method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentCount is forwarded as given, so any limit it sets is applied online.
        ''' </summary>
        Public Overrides Function LoadNativeDocumentsByParent(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal documentCount As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadNativeDocumentsByParent(parentId, parentType, documentCount)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadNativeDocumentsByParent method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes no arguments and returns the online list.
        ''' </summary>
        Public Overrides Function LoadDeletedNativeDocuments() As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDeletedNativeDocuments()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDeletedNativeDocuments method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes no arguments, like LoadDeletedNativeDocuments, and forwards to the online
        ''' LoadDeletedAgendaItems.
        ''' </summary>
        Public Overrides Function LoadDeletedAgendaItems() As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDeletedAgendaItems()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDeletedAgendaItems method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentCountFromStartRow is ByRef and travels on ByRef, so the count set by the online
        ''' provider reaches the caller. fileFolderId defaults to 0 and is forwarded as 0 when
        ''' omitted.
        ''' </summary>
        Public Overrides Function LoadStreamDocumentsByParent(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal numberOfEntries As Integer,
                                                              ByVal startRowDocumntId As Integer, ByRef documentCountFromStartRow As Integer,
                                                              Optional ByVal fileFolderId As Integer = 0) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadStreamDocumentsByParent(parentId, parentType, numberOfEntries, startRowDocumntId, documentCountFromStartRow, fileFolderId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadStreamDocumentsByParent method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards ten arguments in order. documentCountFromStartRow is the only ByRef one and
        ''' returns the online provider's value to the caller.
        ''' </summary>
        Public Overrides Function LoadDocumentListWebPartDocumentsByParent(ByVal parentId As Integer, ByVal parentType As Enums.NodeType,
                                                              ByVal loadDocumentContent As Boolean,
                                                              ByVal numberOfEntries As Integer,
                                                              ByVal startRowDocumentId As Integer,
                                                              ByVal orderBy As GartaNia.Fundamentals.Model.Web.DocumentListWebPartOrderBy,
                                                              ByRef documentCountFromStartRow As Integer,
                                                              ByVal publishedDocumentsOnly As Boolean,
                                                              includeFileSubNodesDocuments As Boolean,
                                                              sortOrder As GartaNia.Fundamentals.Model.Web.DocumentListWebPartSortOrder) As GartaNiaObjectList(Of Fundamentals.Model.Document)

            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentListWebPartDocumentsByParent(parentId, parentType, loadDocumentContent, numberOfEntries, startRowDocumentId, orderBy, documentCountFromStartRow, publishedDocumentsOnly, includeFileSubNodesDocuments, sortOrder)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentListWebPartDocumentsByParent method for this object type")
            End If
        End Function


        ''' <summary>
        ''' TotalCheckedOutDocumentsCount is ByRef, so the total set online is visible to the caller
        ''' next to the returned list. Offline it keeps the caller's value.
        ''' </summary>
        Public Overrides Function LoadCheckedOutFromWebClient(ByVal userId As Integer, ByRef TotalCheckedOutDocumentsCount As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadCheckedOutFromWebClient(userId, TotalCheckedOutDocumentsCount)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadCheckedOutFromWebClient method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentIds is one string and loadDocumentContent a flag, both forwarded unchanged to
        ''' the online LoadDocumentListByDocumentIds.
        ''' </summary>
        Public Overrides Function LoadDocumentListByDocumentIds(ByVal documentIds As String, ByVal loadDocumentContent As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentListByDocumentIds(documentIds, loadDocumentContent)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentListWebPartDocumentsByParent method for this object type")
            End If
        End Function


        ''' <summary>
        ''' newExtension and logAction are forwarded as given. Offline, no kept document's extension
        ''' is changed.
        ''' </summary>
        Public Overrides Function SaveExtension(ByVal documentId As Integer, ByVal newExtension As String, ByVal logAction As Boolean) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.SaveExtension(documentId, newExtension, logAction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveExtension method for this object type")
            End If
        End Function

        ''' <summary>
        ''' callerSource defaults to CallerSource.General. newStatus and changedOnDocumentFlow are
        ''' forwarded unchanged.
        ''' </summary>
        Public Overrides Function SaveStatus(ByVal documentId As Integer, ByVal newStatus As Integer, ByVal changedOnDocumentFlow As Boolean, Optional callerSource As CallerSource = CallerSource.General) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.SaveStatus(documentId, newStatus, changedOnDocumentFlow, callerSource)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveStatus method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards the id and the PhraseMergeOptions object and returns the online document.
        ''' </summary>
        Public Overrides Function VerifyPhraseMergeOptions(ByVal documentId As Integer, ByVal phraseMergeOptions As Model.PhraseMergeOptions) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.VerifyPhraseMergeOptions(documentId, phraseMergeOptions)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call VerifyPhraseMergeOptions method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The three Boolean filters and the skipIds string are forwarded in order.
        ''' </summary>
        Public Overrides Function LoadDocumentsForConvertToPdf(ByVal loadWord As Boolean, ByVal loadExcel As Boolean, ByVal loadPowerPoint As Boolean, ByVal skipIds As String) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadDocumentsForConvertToPdf(loadWord, loadExcel, loadPowerPoint, skipIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentsForConvertToPdf method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Boolean result from the online call. Offline nothing is copied to the home directory.
        ''' </summary>
        Public Overrides Function CopyThumbnailsAndPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CopyThumbnailsAndPreviewsToHomeDirectory(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyThumbnailsAndPreviewsToHomeDirectory method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same single-id Boolean shape as CopyThumbnailsAndPreviewsToHomeDirectory.
        ''' </summary>
        Public Overrides Function CopyThumbnailsToHomeDirectory(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CopyThumbnailsToHomeDirectory(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyThumbnailsToHomeDirectory method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same single-id Boolean shape, forwarding to the online CopyPreviewsToHomeDirectory.
        ''' </summary>
        Public Overrides Function CopyPreviewsToHomeDirectory(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CopyPreviewsToHomeDirectory(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CopyPreviewsToHomeDirectory method for this object type")
            End If
        End Function

        ''' <summary>
        ''' A Sub taking only documentId. The online side effect is the whole of its work.
        ''' </summary>
        Public Overrides Sub DeleteThumbnailsFromHomeDirectory(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.DeleteThumbnailsFromHomeDirectory(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call DeleteThumbnailsFromHomeDirectory method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' The returned string is produced online, and any separator inside it is the online
        ''' provider's choice.
        ''' </summary>
        Public Overrides Function GetThumbnailPathList(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetThumbnailPathList(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetThumbnailPathList method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Mirrors GetThumbnailPathList for previews, and the string comes back unchanged.
        ''' </summary>
        Public Overrides Function GetPreviewPathList(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetPreviewPathList(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetPreviewPathList method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards seven arguments, including encryptContractId, oldKey and newKey, unchanged and
        ''' in order.
        ''' </summary>
        Public Overrides Sub DeleteAllVersions(ByVal documentId As Integer, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean,
                                               ByVal encryptContractId As Integer, ByVal oldKey As String, ByVal newKey As String, ByVal homeDirectoryPath As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.DeleteAllVersions(documentId, actionType, keepDocumentCheckedOut, encryptContractId, oldKey, newKey, homeDirectoryPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call DeleteAllVersions method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' documentIds is one string. The dictionary returned (Integer to String) is the online
        ''' provider's, and callerSource defaults to CallerSource.General.
        ''' </summary>
        Public Overrides Function ChangeStatus(ByVal documentIds As String, ByVal newStatusId As Integer, ByVal changedOnDocumentFlow As Boolean, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ChangeStatus(documentIds, newStatusId, changedOnDocumentFlow, callerSource)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ChangeStatus method for this object type")
            End If
        End Function

        ''' <summary>
        ''' This function overload acts on a string of ids and returns a dictionary. The Sub
        ''' overload further down takes single type and document ids instead.
        ''' </summary>
        Public Overrides Function ChangeDocumentType(ByVal documentIds As String, ByVal newDocumentTypeId As Integer, Optional callerSource As CallerSource = CallerSource.General) As GartaNiaDictionary(Of Integer, String)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ChangeDocumentType(documentIds, newDocumentTypeId, callerSource)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ChangeDocumentType method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards eight arguments, including the mailing list id, the upload path and key, and
        ''' returns the online document.
        ''' </summary>
        Public Overrides Function CreateLetterMergeDocumentFromTemplate(ByVal letterMailingListId As Integer, ByVal gartaNiaDocumentId As Integer, ByVal uploadDocumentPath As String, ByVal document As Fundamentals.Model.Document, ByVal actionType As Enums.ActionType, ByVal cultureName As String, ByVal comment As String, ByVal key As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateLetterMergeDocumentFromTemplate(letterMailingListId, gartaNiaDocumentId, uploadDocumentPath, document, actionType, cultureName, comment, key)
            Else
                Throw New NotImplementedException("CreateLetterMaergeDocumentFromTemplate is not implemented in OfflineProvider")
            End If
        End Function

        ''' <summary>
        ''' Single-id lookup returning the online document.
        ''' </summary>
        Public Overrides Function LoadLetterMergeSource(ByVal documentId As Integer) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadLetterMergeSource(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadLetterMergeSource method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentIds is one string. The dictionary of id to string lists comes from the online
        ''' provider as is.
        ''' </summary>
        Public Overrides Function ShowActiveVersionForPictures(ByVal documentIds As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of String))
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowActiveVersionForPictures(documentIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowActiveVersionForPictures method for this object type")
            End If
        End Function


        Public Overrides Function CheckIn(ByVal checkInParameters As Fundamentals.Model.DocumentProcess.CheckInParameters) As Integer

        End Function

        ''' <summary>
        ''' Single-id call whose string result is the online provider's.
        ''' </summary>
        Public Overrides Function UpdateLetterMergeSource(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.UpdateLetterMergeSource(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UpdateLetterMergeSource method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The returned string is built online from documentId.
        ''' </summary>
        Public Overrides Function CreateLinkToDocument(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateLinkToDocument(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateLinkToDocument method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Takes no arguments. The string comes only from the online provider, so offline there is
        ''' nothing to return.
        ''' </summary>
        Public Overrides Function GetDocumentServiceUrl() As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentServiceUrl()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentServiceUrl method for this object type")
            End If
        End Function

        ''' <summary>
        ''' shortcutId defaults to Nothing, which for Integer is 0, and 0 is forwarded when omitted.
        ''' This overload is chosen by its action argument.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(ByVal documentId As Integer, ByVal action As TypeDNOShortcutAction, Optional shortcutId As Integer = Nothing) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateLinkToDNO(documentId, action, shortcutId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateLinkToDNO method for this object type")
            End If
        End Function

        ''' <summary>
        ''' This overload takes a documentVersionId instead of an action, and both ids are forwarded
        ''' in order.
        ''' </summary>
        Public Overrides Function CreateLinkToDNO(ByVal documentId As Integer, ByVal documentVersionId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateLinkToDNO(documentId, documentVersionId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateLinkToDNO method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Single-document form, forwarding documentId, actionType and comment, and returning the
        ''' online string.
        ''' </summary>
        Public Overrides Function ImplementMSOPproperties(ByVal documentId As Integer, ByVal actionType As Enums.ActionType, ByVal comment As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ImplementMSOPproperties(documentId, actionType, comment)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ImplementMSOPproperties method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Multi-document form of ImplementMSOPproperties: documentIds is one string, and the
        ''' dictionary returned is the online provider's.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesMultiple(documentIds As String, actionType As Enums.ActionType, comment As String) As GartaNiaDictionary(Of Integer, String)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ImplementMSOPpropertiesMultiple(documentIds, actionType, comment)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ImplementMSOPpropertiesMultiple method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Adds projectProfleId to the multi-document shape, and all four arguments are forwarded
        ''' in order.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesFromFileMultiple(documentIds As String, projectProfleId As Integer, actionType As Enums.ActionType, comment As String) As GartaNiaDictionary(Of Integer, String)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ImplementMSOPpropertiesFromFileMultiple(documentIds, projectProfleId, actionType, comment)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ImplementMSOPpropertiesFromFileMultiple method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Single-document counterpart of ImplementMSOPpropertiesFromFileMultiple, returning a
        ''' string instead of a dictionary.
        ''' </summary>
        Public Overrides Function ImplementMSOPpropertiesFromFile(ByVal documentId As Integer, ByVal projectProfleId As Integer, ByVal actionType As Enums.ActionType, ByVal comment As String) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ImplementMSOPpropertiesFromFile(documentId, projectProfleId, actionType, comment)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ImplementMSOPpropertiesFromFile method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The extension argument is an Integer here, not a string, and is forwarded with dateFrom
        ''' unchanged.
        ''' </summary>
        Public Overrides Sub ReExtract(ByVal [extension] As Integer, ByVal dateFrom As Date)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.ReExtract([extension], dateFrom)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ReExtract method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' The single-id form of ReExtract, forwarding only documentId.
        ''' </summary>
        Public Overrides Sub ReExtractById(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.ReExtractById(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ReExtractById method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' The five arguments, including candidateName, the extension string and creationPath, go
        ''' through in order, and the Boolean answer is online only.
        ''' </summary>
        Public Overrides Function CheckNameUsingCreationPath(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal candidateName As String, ByVal [extension] As String, ByVal creationPath As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckNameUsingCreationPath(parentId, parentType, candidateName, [extension], creationPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckNameUsingCreationPath method for this object type")
            End If
        End Function

        ''' <summary>
        ''' parentId, parentType and creationPath are forwarded unchanged, and the Boolean comes
        ''' from the online provider.
        ''' </summary>
        Public Overrides Function CheckPictureFoldersInCreationPath(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal creationPath As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CheckPictureFoldersInCreationPath(parentId, parentType, creationPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckPictureFoldersInCreationPath method for this object type")
            End If
        End Function

        ''' <summary>
        ''' referencedIds is a list of Integer forwarded as the same object.
        ''' </summary>
        Public Overrides Sub UpdateExcelReferences(ByVal documentId As Integer, ByVal referencedIds As GartaNiaObjectList(Of Integer))
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.UpdateExcelReferences(documentId, referencedIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UpdateExcelReferences method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Single-id lookup returning the online list.
        ''' </summary>
        Public Overrides Function LoadExcelReferences(ByVal documentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadExcelReferences(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadExcelReferences method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same parameters as GetDocumentCountByParent but calls the online
        ''' GetDocumentCountOfParent, so the two may return different counts.
        ''' </summary>
        Public Overrides Function GetDocumentCountOfParent(ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentCountOfParent(parentId, parentType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentCountByParent method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards to the online GetDocumentCountByParent, which is a different member from
        ''' GetDocumentCountOfParent despite the identical parameters.
        ''' </summary>
        Public Overrides Function GetDocumentCountByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentCountByParent(parentId, parentType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentCountByParent method for this object type")
            End If
        End Function

        ''' <summary>
        ''' parentIds is one string carrying several parents. The single Integer returned is the
        ''' online count.
        ''' </summary>
        Public Overrides Function GetDocumentCountByParentIds(ByVal parentIds As String, ByVal parentType As NodeType) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDocumentCountByParentIds(parentIds, parentType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDocumentCountByParentIds method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Even this member throws offline: the call succeeds only when SharedOnlineProvider is
        ''' set.
        ''' </summary>
        Public Overrides Function CreateDocumentCreatedInOffline(ByVal document As Fundamentals.Model.Document, ByVal uploadFileName As String, ByVal cultureName As String, ByVal createType As CreateDocumentType, ByVal comment As String) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CreateDocumentCreatedInOffline(document, uploadFileName, cultureName, createType, comment)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateDocumentCreatedInOffline method for this object type")
            End If
        End Function


        ''' <summary>
        ''' The Sub overload of ChangeDocumentType takes the current type, the new type and a single
        ''' documentId, forwarded in that order with callerSource.
        ''' </summary>
        Public Overrides Sub ChangeDocumentType(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal documentId As Integer, Optional callerSource As CallerSource = CallerSource.General)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.ChangeDocumentType(currentTypeId, newTypeId, documentId, callerSource)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ChangeDocumentType method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Returns the online dictionary of name to bytes as is.
        ''' </summary>
        Public Overrides Function LoadThumbnailsAndPreviews(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadThumbnailsAndPreviews(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadThumbnailsAndPreviews method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same dictionary shape as LoadThumbnailsAndPreviews, from the online LoadThumbnails.
        ''' </summary>
        Public Overrides Function LoadThumbnails(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadThumbnails(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadThumbnails method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Same dictionary shape, forwarded to the online LoadPreviews.
        ''' </summary>
        Public Overrides Function LoadPreviews(ByVal documentId As Integer) As GartaNiaDictionary(Of String, Byte())
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadPreviews(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadPreviews method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Returns the online list of Integer ids for fileId.
        ''' </summary>
        Public Overrides Function LoadIdByFileId(ByVal fileId As Integer) As GartaNiaObjectList(Of Integer)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadIdByFileId(fileId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadIdByFileId method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Keyed by webCommentAttachmentId rather than a document id, and the online document is
        ''' returned.
        ''' </summary>
        Public Overrides Function LoadByWebCommentAttachmentId(ByVal webCommentAttachmentId As Integer) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByWebCommentAttachmentId(webCommentAttachmentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadById method for this object type")
            End If
        End Function

        ''' <summary>
        ''' oneDriveIds is one string forwarded unchanged, and the online list comes back.
        ''' </summary>
        Public Overrides Function LoadByOneDriveIds(ByVal oneDriveIds As String) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByOneDriveIds(oneDriveIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadById method for this object type")
            End If
        End Function


        ''' <summary>
        ''' Single-id Sub whose only effect is the online call.
        ''' </summary>
        Public Overrides Sub AddToNeededToConvertVideo(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.AddToNeededToConvertVideo(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call AddToNeededToConvertVideo method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' pageNumber and uploadFileName are forwarded unchanged, including a page number of 0.
        ''' </summary>
        Public Overrides Sub CreateThumbnailFromUploadedFile(ByVal documentId As Integer, ByVal uploadFileName As String, ByVal pageNumber As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.CreateThumbnailFromUploadedFile(documentId, uploadFileName, pageNumber)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CreateThumbnailFromUploadedFile method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Both paths and pageNumber go through in order with documentId.
        ''' </summary>
        Public Overrides Sub SaveUploadedByUserPreviewThumbnail(ByVal documentId As Integer, ByVal pathToPreview As String, ByVal pathToThumbnail As String, ByVal pageNumber As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SaveUploadedByUserPreviewThumbnail(documentId, pathToPreview, pathToThumbnail, pageNumber)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveUploadedByUserPreviewThumbnail method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Single-id call returning the online path string.
        ''' </summary>
        Public Overrides Function GetUploadedByUserThumbnailPath(ByVal documentId As Integer) As String
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetUploadedByUserThumbnailPath(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetUploadedByUserThumbnailPath method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentId and pageNumber are forwarded in order.
        ''' </summary>
        Public Overrides Sub MakeThumbnailDefault(ByVal documentId As Integer, ByVal pageNumber As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.MakeThumbnailDefault(documentId, pageNumber)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call MakeThumbnailDefault method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' A Sub that forwards only documentId. Offline, the throw is its only effect.
        ''' </summary>
        Public Overrides Sub RemoveFromDailyMail(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.RemoveFromDailyMail(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call RemoveFromDailyMail method for this object type")
            End If


        End Sub

        ''' <summary>
        ''' Takes no arguments and returns the online count, with no offline zero.
        ''' </summary>
        Public Overrides Function GetDailyMailDocumentsCount() As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.GetDailyMailDocumentsCount()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call GetDailyMailDocumentsCount method for this object type")
            End If

        End Function

        ''' <summary>
        ''' documentId and userId are forwarded, and the Boolean is the online answer.
        ''' </summary>
        Public Overrides Function CanViewDailyMailDocument(ByVal documentId As Integer, ByVal userId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.CanViewDailyMailDocument(documentId, userId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CanViewDailyMailDocument method for this object type")
            End If
        End Function

        ''' <summary>
        ''' newValue is a Boolean forwarded as given.
        ''' </summary>
        Public Overrides Sub EditConfidential(ByVal documentId As Integer, ByVal newValue As Boolean)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.EditConfidential(documentId, newValue)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call EditConfidential method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' entryDataId and logEntryId default to Nothing, which for Integer is 0, so omitted values
        ''' reach the online provider as 0.
        ''' </summary>
        Public Overrides Sub SaveDailyMailParts(document As GartaNia.Fundamentals.Model.Document, Optional entryDataId As Integer = Nothing, Optional logEntryId As Integer = Nothing)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SaveDailyMailParts(document, entryDataId, logEntryId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveDailyMailParts method for this object type")
            End If
        End Sub


        ''' <summary>
        ''' identity is a string forwarded unchanged, and the online list is returned.
        ''' </summary>
        Public Overrides Function LoadByIdentity(ByVal identity As String) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByIdentity(identity)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByIdentity method for this object type")
            End If
        End Function
        ''' <summary>
        ''' Keyed by fileId. Offline there is no kept-document fallback here, unlike
        ''' LoadAllMarkedOfflineInFile.
        ''' </summary>
        Public Overrides Function LoadAllFromFile(ByVal fileId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadAllFromFile(fileId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByIdentity method for this object type")
            End If
        End Function


        ''' <summary>
        ''' showPublishVersion defaults to False and is forwarded with the other two arguments.
        ''' </summary>
        Public Overrides Function ShowPdfPreview(ByVal documentId As Integer, ByVal updateRecentlyUsed As Boolean, Optional showPublishVersion As Boolean = False) As Fundamentals.Model.Document
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.ShowPdfPreview(documentId, updateRecentlyUsed, showPublishVersion)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ShowPdfPreview method for this object type")
            End If
        End Function

        ''' <summary>
        ''' previewPath and contentPath are forwarded unchanged.
        ''' </summary>
        Public Overrides Sub SavePdfPreview(ByVal documentId As Integer, ByVal previewPath As String, contentPath As String)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SavePdfPreview(documentId, previewPath, contentPath)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SavePdfPreview method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Throws whether or not SharedOnlineProvider is set, so useAsSource is never applied
        ''' through this class.
        ''' </summary>
        Public Overrides Sub Change_UseAsSource(ByVal documentId As Integer, ByVal useAsSource As Boolean)
            Throw New NotImplementedException("Offline provider shouldn't call SendToDocumentBox method for this object type")
        End Sub

        ''' <summary>
        ''' Throws unconditionally, without consulting SharedOnlineProvider.
        ''' </summary>
        Public Overrides Sub Lock(ByVal documentId As Integer, ByVal changedOnDocumentFlow As Boolean, ByVal userId As Integer)
            Throw New NotImplementedException("Offline provider shouldn't call Lock method for this object type")
        End Sub
        ''' <summary>
        ''' Throws unconditionally, like Lock.
        ''' </summary>
        Public Overrides Sub Unlock(ByVal documentId As Integer, ByVal userId As Integer)
            Throw New NotImplementedException("Offline provider shouldn't call Unlock method for this object type")
        End Sub
        ''' <summary>
        ''' The multi-id form also throws unconditionally and never returns a dictionary.
        ''' </summary>
        Public Overrides Function LockMultiple(ByVal documentIds As String, ByVal changedOnDocumentFlow As Boolean) As GartaNiaDictionary(Of Integer, String)
            Throw New NotImplementedException("Offline provider shouldn't call Lock method for this object type")
        End Function
        ''' <summary>
        ''' Throws unconditionally, like the other lock members.
        ''' </summary>
        Public Overrides Function UnlockMultiple(ByVal documentIds As String) As GartaNiaDictionary(Of Integer, String)
            Throw New NotImplementedException("Offline provider shouldn't call Unlock method for this object type")
        End Function

        ''' <summary>
        ''' Throws unconditionally. None of the email fields, including both the string and Date
        ''' sent values, are stored.
        ''' </summary>
        Public Overrides Sub SaveEmailInfo(ByVal parentFolderId As Integer, ByVal documentId As Integer, ByVal subject As String, ByVal sender As String, ByVal recipient As String, ByVal sentDate As String, sentDateD As Date, ByVal isShortcut As Boolean)
            Throw New NotImplementedException("Offline provider shouldn't call SaveEmailInfo method for this object type")
        End Sub

        ''' <summary>
        ''' Throws unconditionally, even with a shared online provider.
        ''' </summary>
        Public Overrides Sub DeleteEmailInfo(ByVal parentFolderId As Integer, ByVal documentId As Integer, ByVal isShortcut As Boolean)
            Throw New NotImplementedException("Offline provider shouldn't call DeleteEmailInfo method for this object type")
        End Sub

        ''' <summary>
        ''' Throws unconditionally, so no size is reported through this class.
        ''' </summary>
        Public Overrides Function GetDocumentSize(ByVal documentId As Integer, ByVal key As String) As Long
            Throw New NotImplementedException("Offline provider shouldn't call GetDocumentSize method for this object type")
        End Function

        ''' <summary>
        ''' Throws unconditionally, with no DateTime default.
        ''' </summary>
        Public Overrides Function GetSentDateFromEmailInfo(ByVal documentId As Integer) As DateTime
            Throw New NotImplementedException("Offline provider shouldn't call GetSentDateFromEmailInfo method for this object typ")
        End Function

        ''' <summary>
        ''' Throws unconditionally, unlike LoadAllFromFile, which forwards when online.
        ''' </summary>
        Public Overrides Function LoadAllFromFileWithoutPermissions(ByVal fileId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Throw New NotImplementedException("Offline provider shouldn't call LoadAllFromFileWithoutPermissions method for this object typ")
        End Function

        ''' <summary>
        ''' Throws unconditionally. None of the paths, the page number or the error message are
        ''' recorded.
        ''' </summary>
        Public Overrides Sub SavePreviewThumbnailPathes(ByVal documentId As Integer, ByVal pathToThumbnail As String, ByVal pathToPreview As String, ByVal pageNumber As Integer, ByVal errorMessage As String)
            Throw New NotImplementedException("Offline provider shouldn't call SavePreviewThumbnailPathes method for this object type")
        End Sub

        ''' <summary>
        ''' Throws unconditionally, whether or not SharedOnlineProvider is set.
        ''' </summary>
        Public Overrides Function CreateDecisionDocumentFromTemplate(ByVal document As Fundamentals.Model.Document, ByVal agendaItemId As Integer) As Fundamentals.Model.Document
            Throw New NotImplementedException("Offline provider shouldn't call CreateDecisionDocumentFromTemplate method for this object type")
        End Function

        ''' <summary>
        ''' Throws unconditionally, like CreateDecisionDocumentFromTemplate.
        ''' </summary>
        Public Overrides Function CreateDecisionDocumentFromFile(ByVal homeDirectoryPathToDocument As String, ByVal document As Fundamentals.Model.Document,
                                                                 ByVal agendaItemId As Integer) As Fundamentals.Model.Document
            Throw New NotImplementedException("Offline provider shouldn't call CreateDecisionDocumentFromFile method for this object type")
        End Function


        ''' <summary>
        ''' Takes only documentId, and the online provider determines the user whose checkout is
        ''' undone.
        ''' </summary>
        Public Overrides Sub UndoCheckOutOfAnotherUser(ByVal documentId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.UndoCheckOutOfAnotherUser(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UndoCheckOutOfAnotherUser method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Throws unconditionally, so no preview path string is ever returned.
        ''' </summary>
        Public Overrides Function SaveDocumentPdfPreview(ByVal documentId As Integer) As String
            Throw New NotImplementedException("SaveDocumentPdfPreview is not implemented in OfflineProvider")
        End Function

        ''' <summary>
        ''' Throws a NotImplementedException with no message, regardless of SharedOnlineProvider.
        ''' </summary>
        Public Overrides Function LoadPhrasesByMergeType(ByVal mergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum) As GartaNiaObjectList(Of Model.Document)
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Throws unconditionally, with no message.
        ''' </summary>
        Public Overrides Function LoadPhrasesByCustomFieldNameList(ByVal idList As String) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Throw New NotImplementedException()
        End Function
        ''' <summary>
        ''' Throws unconditionally, with no message.
        ''' </summary>
        Public Overrides Function LoadPhrasesByIdList(ByVal idList As String) As GartaNiaObjectList(Of Model.Document)
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Throws unconditionally, so none of the seven arguments are used.
        ''' </summary>
        Public Overrides Function CreateDistributionDocument(ByVal documentId As Integer, contactId As Integer, documentRegistrationId As Integer, useRecipientsFile As Boolean, ByVal distributionFileId As Integer, ByVal distributionFolderName As String, ByVal cultureName As String) As Fundamentals.Model.Document
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Throws unconditionally, whether or not a shared online provider exists.
        ''' </summary>
        Public Overrides Function CreateSigningDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, ByVal TableId As TableId, ByVal distributionParentId As Integer, ByVal distributionParentType As NodeType, ByVal distributionFolderName As String, ByVal cultureName As String) As Model.Document
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Throws unconditionally, so the pages list and options are never read.
        ''' </summary>
        Public Overrides Function PreviewDistributionDocument(ByVal documentId As Integer, ByVal recordId As Integer, ByVal tableId As TableId, ByVal cultureName As String, ByVal homeDirectory As String, ByVal options As Model.DigitalPost.Shipment.OptionsEnum, ByVal pages As GartaNiaObjectList(Of Integer)) As String
            Throw New NotImplementedException()
        End Function
        ''' <summary>
        ''' Throws unconditionally, with no version information returned.
        ''' </summary>
        Public Overrides Function GetDocumentsInformationByName(documentName As String, [extension] As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As Fundamentals.Model.DocumentImport.DocumentVersionUpdateInfo
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' UserId defaults to Nothing, which for Integer is 0, and that 0 is forwarded when
        ''' omitted.
        ''' </summary>
        Public Overrides Sub SaveSigningRoleTypeId(documentId As Integer, ByVal newSigningRoleTypeId As Integer, Optional UserId As Integer = Nothing)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Document.SaveSigningRoleTypeId(documentId, newSigningRoleTypeId, UserId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveSigningRoleTypeId method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Single-id Boolean query answered only online.
        ''' </summary>
        Public Overrides Function IsUsedInActiveEnvelope(documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsUsedInActiveEnvelope(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsUsedInActiveEnvelope method for this object type")
            End If
        End Function

        ''' <summary>
        ''' documentIds is one string, and the single Boolean answer comes from the online provider.
        ''' </summary>
        Public Overrides Function AreUsedInActiveEnvelope(documentIds As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.AreUsedInActiveEnvelope(documentIds)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call AreUsedInActiveEnvelope method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Throws unconditionally, with no message.
        ''' </summary>
        Public Overrides Sub GenerateThumbnail(documentId As Integer)
            Throw New NotImplementedException()
        End Sub
        ''' <summary>
        ''' Throws unconditionally, so no Boolean is ever returned here.
        ''' </summary>
        Public Overrides Function CheckInLock(ByVal documentId As Integer) As Boolean
            Throw New NotImplementedException("Offline provider shouldn't call CheckInLock method for this object type")
        End Function
        ''' <summary>
        ''' Throws unconditionally, even when online.
        ''' </summary>
        Public Overrides Sub CheckInUnLock(ByVal documentId As Integer)
            Throw New NotImplementedException("Offline provider shouldn't call CheckInUnLock method for this object type")
        End Sub
        ''' <summary>
        ''' Throws unconditionally, like CheckInLock.
        ''' </summary>
        Public Overrides Function GetCheckInLock(ByVal documentId As Integer) As Boolean
            Throw New NotImplementedException("Offline provider shouldn't call GetCheckInLock method for this object type")
        End Function

        ''' <summary>
        ''' Throws unconditionally, so the defaults of 0 for parentId and the zero enum value for
        ''' parentType are never used.
        ''' </summary>
        Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(documentId As Integer, Optional parentId As Integer = Nothing, Optional parentType As NodeType = Nothing) As Boolean
            Throw New NotImplementedException("Offline provider shouldn't call RestoreFromAutomaticDiscardingRecycleBin method for this object type")
        End Function

        ''' <summary>
        ''' Single-id Boolean query forwarded to the online IsNativeDocument.
        ''' </summary>
        Public Overrides Function IsNativeDocument(ByVal documentId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.IsNativeDocument(documentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsNativeDocument method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The arguments are in node-type-then-id order, the reverse of most members here, and are
        ''' forwarded in that same order.
        ''' </summary>
        Public Overrides Function LoadTitlesByParent(parentNodeType As NodeType, parentId As Integer) As GartaNiaObjectList(Of Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadTitlesByParent(parentNodeType, parentId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsNativeDocument method for this object type")
            End If
        End Function

        ''' <summary>
        ''' nodeTypeId is an Integer rather than a NodeType. All five arguments, including statusId
        ''' and loadCustomData, pass through unchanged.
        ''' </summary>
        Public Overrides Function LoadByNodeId(nodeId As Integer, nodeTypeId As Integer, userId As Integer, statusId As Integer, loadCustomData As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Document.LoadByNodeId(nodeId, nodeTypeId, userId, statusId, loadCustomData)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call LoadByIdentity method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Throws unconditionally, with no message, whether or not SharedOnlineProvider is set.
        ''' </summary>
        Public Overrides Sub ClearPublished(ByVal documentId As Integer)
            Throw New NotImplementedException()
        End Sub


#End Region


    End Class

#End Region


End Namespace
