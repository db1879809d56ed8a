' Records how often features are used per week and maps document context-menu jobs to the feature
' ids that get counted. TrackDocumentContextMenu converts a Job through ConvertJobToFeatureEnum
' and passes the result to the provider's FeatureTrack store, skipping jobs that map to NotInUse;
' Track records a feature id with no mapping. The previous-weeks methods let a caller check for,
' load, transfer and delete older records, and each delegates to the provider after a null check.
' Instances carry a feature id, week and count and round-trip through XML attributes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Feature
Imports System.Xml

Namespace Model.FeatureTrack

  Partial Public Class FeatureTrack
    Inherits GartaNiaObject

#Region "Constructor/Factory"

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As FeatureTrack
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New FeatureTrack(provider)
    End Function

#End Region

#Region "Properties"

    Public Property FeatureId As FeatureEnum
    ''' <summary>
    ''' FeatureWeek and FeatureCount are plain integers set by FromXml or by the caller; nothing in
    ''' this class derives the week number.
    ''' </summary>
    Public Property FeatureWeek As Integer
    Public Property FeatureCount As Integer

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

      'always call the base implementation
      Dim _element As XmlElement = MyBase.ToXml(parentElement)

      'add the property data as attributes of the element.
      SetAttribute(_element, "featureId", CInt(Me.FeatureId))
      ' FromXml reads the same three attribute names, so renaming one here breaks round-tripping.
      SetAttribute(_element, "featureCount", Me.FeatureCount)
      SetAttribute(_element, "featureWeek", Me.FeatureWeek)

      Return _element

    End Function

    ''' <summary>
    ''' Accepts only an element named FeatureTrack and throws ArgumentException otherwise. featureId
    ''' is cast to FeatureEnum without checking that it is a defined member.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As FeatureTrack

      'the element name decides if we can use this XMLelement to initialize this object instance.
      If Not currentElement.Name = GetType(FeatureTrack).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FeatureTrack).Name, currentElement.Name))
      End If

      Return New FeatureTrack(provider) With {
        .FeatureId = CType(GetInteger(currentElement, "featureId"), FeatureEnum),
        .FeatureCount = GetInteger(currentElement, "featureCount"),
        .FeatureWeek = GetInteger(currentElement, "featureWeek")
      }

    End Function

#End Region

#Region "Business Logic"

#Region "Methods"

    ''' <summary>
    ''' Records the feature id as given. Unlike TrackDocumentContextMenu it does not filter out
    ''' NotInUse, so the caller decides what gets counted.
    ''' </summary>
    Public Shared Sub Track(provider As Provider, featureId As FeatureEnum)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.FeatureTrack.Track(featureId)

    End Sub

    ''' <summary>
    ''' Only jobs listed in ConvertJobToFeatureEnum are tracked. Any other Job maps to NotInUse and
    ''' causes no provider call at all.
    ''' </summary>
    Public Shared Sub TrackDocumentContextMenu(provider As Provider, job As GartaNia.Fundamentals.Enums.Job)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim _feature As FeatureEnum = ConvertJobToFeatureEnum(job)

      If Not _feature = GartaNia.Fundamentals.Model.Feature.FeatureEnum.NotInUse Then
        provider.FeatureTrack.Track(_feature)
      End If

    End Sub

    ''' <summary>
    ''' This method, LoadPreviousWeeks, TransferFeatureTrack and DeletePreviousWeeks together
    ''' support a check, load, transfer and delete sequence. The methods themselves enforce no order
    ''' between these calls.
    ''' </summary>
    Public Shared Function ExistPreviousWeeks(provider As Provider) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.FeatureTrack.ExistPreviousWeeks()

    End Function

    Public Shared Sub DeletePreviousWeeks(provider As Provider)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.FeatureTrack.DeletePreviousWeeks()

    End Sub

    Public Shared Function LoadPreviousWeeks(provider As Provider) As GartaNiaObjectList(Of FeatureTrack)

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.FeatureTrack.LoadPreviousWeeks

    End Function

    ''' <summary>
    ''' The two overloads name the destination either by customer name plus a database name given as
    ''' bytes, or by an installation id. The Boolean result comes from the provider and is returned
    ''' unchanged.
    ''' </summary>
    Public Shared Function TransferFeatureTrack(provider As Provider, featureTrack As FeatureTrack, customerName As String, dataBaseName As Byte()) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.FeatureTrack.TransferFeatureTrack(featureTrack, customerName, dataBaseName)

    End Function

    Public Shared Function TransferFeatureTrack(provider As Provider, featureTrack As FeatureTrack, installationId As Integer) As Boolean

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.FeatureTrack.TransferFeatureTrack(featureTrack, installationId)

    End Function

    ''' <summary>
    ''' Only checks that the base Provider is set and loads nothing, so the properties keep their
    ''' current values.
    ''' </summary>
    Public Overrides Sub Reload()
      If Me.Provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
    End Sub

#End Region

#Region "Help Functions"

    ''' <summary>
    ''' Maps each context-menu Job to one FeatureEnum for usage counting. Related jobs, such as
    ''' single and multiple variants or plain and UsingTemplate variants, share one feature and so
    ''' are counted together.
    ''' </summary>
    Private Shared Function ConvertJobToFeatureEnum(job As Job) As FeatureEnum

      ' A new context-menu Job needs a Case here to be tracked, since the Else branch returns
      ' NotInUse and TrackDocumentContextMenu then skips it.
      Select Case job

        'Document - ContextMenu
        Case Enums.Job.CreateDocumentFromTemplateReference
          Return FeatureEnum.ContextMenu_Document_CreateDocumentFromTemplateReference
        Case Enums.Job.ViewReferencedTemplate
          Return FeatureEnum.ContextMenu_Document_ViewReferencedTemplate
        Case Enums.Job.OpenDocument
          Return FeatureEnum.ContextMenu_Document_Edit
        Case Enums.Job.OpenDocumentWith
          Return FeatureEnum.ContextMenu_Document_OpenWith
        Case Enums.Job.CheckOutDocument
          Return FeatureEnum.ContextMenu_DocumentAction_CheckOut
        Case Enums.Job.CheckinDocument
          Return FeatureEnum.ContextMenu_DocumentAction_CheckIn
        Case Enums.Job.ForceCheckInDocument
          Return FeatureEnum.ContextMenu_DocumentAction_ForceCheckIn
        Case Enums.Job.UndoCheckoutDocument
          Return FeatureEnum.ContextMenu_DocumentAction_UndoCheckOut
        Case Enums.Job.UndoCheckoutDocumentOfAnotherUser
          Return FeatureEnum.ContextMenu_DocumentAction_UndoCheckOutOfAnotherUser
        ' Deleting one document from a folder and deleting a selection of objects are both counted
        ' as ContextMenu_Document_Delete.
        Case Enums.Job.DeleteDocumentFromFolder, Enums.Job.DeleteObjects
          Return FeatureEnum.ContextMenu_Document_Delete
        Case Enums.Job.DeleteMenuItemBookmark
          Return FeatureEnum.ContextMenu_DocumentShortCut_Delete
        Case Enums.Job.DeleteFavouriteContent
          Return FeatureEnum.ContextMenu_FavouriteContent_Delete
        Case Enums.Job.RemovePDFPassword
          Return FeatureEnum.ContextMenu_Document_RemovePDFPassword
        ' Copying a document link to the clipboard and saving it to a file both count as
        ' ContextMenu_Document_SaveShortcutToFileLocate.
        Case Enums.Job.SaveDocumentLinkInClipboard, Enums.Job.SaveDocumentLinkToFile
          Return FeatureEnum.ContextMenu_Document_SaveShortcutToFileLocate
        Case Enums.Job.SendLinkToDocumentByEmail, Enums.Job.SendLinkToDocumentUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveToEmailFileLocate
        ' The GartaNiaReader link jobs, with or without a template, both map to
        ' ContextMenu_Document_SaveToEmail_Template.
        Case Enums.Job.SendLinkToDocumentWithGartaNiaReader, Enums.Job.SendLinkToDocumentWithGartaNiaReaderUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveToEmail_Template
        Case Enums.Job.CopySelectionToClipboard, Enums.Job.CopySelectionToClipboardUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveToClipBoardFileLocate
        Case Enums.Job.SendDocumentURLToContact
          Return FeatureEnum.ContextMenu_Document_SendDocumentURLToContact
        Case Enums.Job.CopyNodeReference
          Return FeatureEnum.ContextMenu_MixedObject_CopyURL
        ' The single and multiple custom send-to-shortcut jobs collapse into one feature, so the
        ' count does not show how many items were selected.
        Case Enums.Job.CustomSendToShortcut, Enums.Job.CustomSendToMultipleShortcuts
          Return FeatureEnum.ContextMenu_Document_CustomSendToShortcut
        ' Save to file, save to email and save to clipboard each have their own feature, and each
        ' folds its UsingTemplate variant into the plain one.
        Case Enums.Job.SaveDocumentToFile, Enums.Job.SaveDocumentToFileUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveDocumentToFile
        Case Enums.Job.SaveDocumentToEmail, Enums.Job.SaveDocumentToEmailUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveDocumentToEmail
        Case Enums.Job.SendToEmailUsingTemplate, Enums.Job.SendToMultipleEmailOutputChannelsUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SendToEmailUsingTemplate
        Case Enums.Job.SaveDocumentToClipboard, Enums.Job.SaveDocumentToClipboardUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SaveDocumentToClipBoard
        Case Enums.Job.SendDocumentToProcess, Enums.Job.SendDocumentToMultipleProcesses
          Return FeatureEnum.ContextMenu_Document_SendToContact
        ' Printing directly and printing with a print set are both recorded under
        ' ContextMenu_Document_Print.
        Case Enums.Job.PrintDocument, Enums.Job.PrintDocumentUsingPrintSet
          Return FeatureEnum.ContextMenu_Document_Print
        Case Enums.Job.CreateLinkToDocument
          Return FeatureEnum.ContextMenu_Document_CreateLinkToDocument
        Case Enums.Job.CustomSendToDocument, Enums.Job.CustomSendToMultipleDocuments
          Return FeatureEnum.ContextMenu_Document_CustomSendToDocument
        Case Enums.Job.PrepareSigningDocument, Enums.Job.PrepareSigningMultipleDocuments
          Return FeatureEnum.ContextMenu_Document_PrepareForSigning
        ' The PDF jobs follow the same pattern as the document jobs above, with each plain and
        ' UsingTemplate pair mapping to its own Pdf feature.
        Case Enums.Job.SavePDFToFile, Enums.Job.SavePDFToFileUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SavePdfToFile
        Case Enums.Job.SavePDFToEmail, Enums.Job.SavePDFToEmailUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SavePdfToEmail
        Case Enums.Job.SavePDFToClipboard, Enums.Job.SavePDFToClipboardUsingTemplate
          Return FeatureEnum.ContextMenu_Document_SavePdfToClipBoard
        Case Enums.Job.SendPDFToProcess, Enums.Job.SendPDFToMultipleProcesses
          Return FeatureEnum.ContextMenu_Document_SendPdfToContact
        Case Enums.Job.PublishExternal
          Return FeatureEnum.ContextMenu_Document_ExternalPublish
        Case Enums.Job.RepublishExternal
          Return FeatureEnum.ContextMenu_Document_ExternalRepublish
        Case Enums.Job.UnpublishExternal
          Return FeatureEnum.ContextMenu_Document_ExternalUnpublish
        Case Enums.Job.StartDocumentFlow
          Return FeatureEnum.ContextMenu_DocumentFlow_StartDocumentFlow
        Case Enums.Job.ViewDocumentActions
          Return FeatureEnum.ContextMenu_DocumentFlow_ViewDocumentActions
        ' Showing the active version of a document or of a document action maps to one
        ' ShowActiveVersion feature; the Pdf variants further down map to a separate feature.
        Case Enums.Job.ShowActiveDocumentVersion, Enums.Job.ShowActiveDocumentActionVersion
          Return FeatureEnum.ContextMenu_DocumentAction_ShowActiveVersion
        Case Enums.Job.GetDocumentVersionsList
          Return FeatureEnum.ContextMenu_DocumentVersion_GetList
        Case Enums.Job.AddFavouriteContentItem, Enums.Job.AddFavouriteContentItemByKeyPhrase
          Return FeatureEnum.ContextMenu_FavouriteContent_Add
        ' The Add and Set clipboard jobs stay distinct: Add jobs map to ContextMenu_Clipboard_Add
        ' and Set jobs to ContextMenu_Clipboard_ClearAndAdd.
        Case Enums.Job.AddItemToClipboard, Enums.Job.AddContentToClipboard
          Return FeatureEnum.ContextMenu_Clipboard_Add
        Case Enums.Job.SetItemToClipboard, Enums.Job.SetContentToClipboard
          Return FeatureEnum.ContextMenu_Clipboard_ClearAndAdd
        Case Enums.Job.CopyItems
          Return FeatureEnum.ContextMenu_CopyCutPaste_Copy
        Case Enums.Job.CutItems
          Return FeatureEnum.ContextMenu_CopyCutPaste_Cut
        Case Enums.Job.PasteItemsFromClipboard
          Return FeatureEnum.ContextMenu_CopyCutPaste_Paste
        Case Enums.Job.PasteAsReferenceFromClipboard
          Return FeatureEnum.ContextMenu_CopyCutPaste_PasteShortcut
        ' For status, lock and unlock, the document-level job and the object-level job share one
        ' feature, so each count covers both scopes.
        Case Enums.Job.ChangeDocumentListStatus, Enums.Job.ChangeObjectStatus
          Return FeatureEnum.ContextMenu_Document_ChangeStatus
        Case Enums.Job.LockDocument, Enums.Job.LockObject
          Return FeatureEnum.ContextMenu_Document_Lock
        Case Enums.Job.UnlockDocument, Enums.Job.UnlockObject
          Return FeatureEnum.ContextMenu_Document_UnLock
        Case Enums.Job.CensorDocument
          Return FeatureEnum.ContextMenu_PublicAccess_CensorDocument
        Case Enums.Job.ShowActiveDocumentActionPdfVersion, Enums.Job.ShowActiveDocumentPdfVersion
          Return FeatureEnum.ContextMenu_DocumentAction_ShowActiveVersion_Pdf
        ' Plain copy and copy-to-pdf stay separate features, and each covers both the CopyNode and
        ' CopyNewDocumentOnly variants.
        Case Enums.Job.CopyNode, Enums.Job.CopyNewDocumentOnly
          Return FeatureEnum.ContextMenu_Document_Copy
        Case Enums.Job.CopyNodeToPdf, Enums.Job.CopyNewDocumentOnlyToPdf
          Return FeatureEnum.ContextMenu_Document_CopyToPdf
        Case Enums.Job.CombineDocuments
          Return FeatureEnum.ContextMenu_Document_CombineDocuments
        ' Only the Step1 jobs of the move and shortcut operations are listed; any job not named in
        ' a Case falls through to NotInUse.
        Case Enums.Job.MoveDocumentStep1, Enums.Job.MoveObjectsStep1
          Return FeatureEnum.ContextMenu_Document_MoveMultiple
        Case Enums.Job.InsertNewDocumentShortcutStep1, Enums.Job.MoveLocationRefInsertNewDocumentStep1
          Return FeatureEnum.ContextMenu_ShortCut_CreateToLocation
        Case Enums.Job.GetShortcutLocations
          Return FeatureEnum.ContextMenu_OrganizationHierachy_LoadShortcutLocations
        Case Enums.Job.AddNotification
          Return FeatureEnum.ContextMenu_Notification_Add
        Case Enums.Job.GetNotificationList
          Return FeatureEnum.ContextMenu_Notification_ShowList
        Case Enums.Job.ShowNoteList
          Return FeatureEnum.ContextMenu_Note_ShowNoteList
        Case Enums.Job.EditThumbnail
          Return FeatureEnum.ContextMenu_Document_EditThumbnail
        ' Single and batch Office 2007 conversion share one feature.
        Case Enums.Job.ConvertDocumentActionToOffice2007, Enums.Job.BatchConvertDocumentActionToOffice2007
          Return FeatureEnum.ContextMenu_DocumentAction_ConvertToOffice2007
        Case Enums.Job.GetPermissions
          Return FeatureEnum.ContextMenu_Permission_GetAll
        ' Each archive destination (file, email, clipboard and process) has its own feature, and
        ' document and hierarchy archives are counted together within each one.
        Case Enums.Job.ArchiveDocumentsToZipToFileLocate, Enums.Job.ArchiveHierarchyToZipToFileLocate
          Return FeatureEnum.ContextMenu_Document_ArchiveToZipToFile
        Case Enums.Job.ArchiveDocumentsToZipToEmailLocate, Enums.Job.ArchiveHierarchyToZipToEmailLocate
          Return FeatureEnum.ContextMenu_Document_ArchiveToZipToEmail
        Case Enums.Job.ArchiveDocumentsToZipToClipboardLocate, Enums.Job.ArchiveHierarchyToZipToClipboardLocate
          Return FeatureEnum.ContextMenu_Document_ArchiveToZipToClipBoard
        Case Enums.Job.ArchiveDocumentsToZipToProcessLocate, Enums.Job.ArchiveHierarchyToZipToProcessLocate
          Return FeatureEnum.ContextMenu_Document_ArchiveToZipToContact
        Case Enums.Job.CreateMeeting
          Return FeatureEnum.ContextMenu_Document_CreateMeetingRequest
        Case Enums.Job.CreateOutlookTask
          Return FeatureEnum.ContextMenu_Document_CreateOutlookTask
        Case Enums.Job.ChangeDocumentType, Enums.Job.ChangeObjectType
          Return FeatureEnum.ContextMenu_Document_ChangeDocumentType
        Case Enums.Job.ExecuteReport
          Return FeatureEnum.ContextMenu_Report_Execute
        Case Enums.Job.ExecuteCustomButtonScript
          Return FeatureEnum.ContextMenu_UserDefinedMenu_Execute
        Case Enums.Job.ExecuteWorkflow
          Return FeatureEnum.ContextMenu_Workflow_Execute
        Case Enums.Job.ShowWFLog
          Return FeatureEnum.ContextMenu_Workflow_ShowWFLog
        ' GetPermissionList and GetPermissions are separate jobs with separate features:
        ' ViewReadPermissionsForItem here and Permission_GetAll above.
        Case Enums.Job.GetPermissionList
          Return FeatureEnum.ContextMenu_General_ViewReadPermissionsForItem
        Case Enums.Job.GetRolesForItem
          Return FeatureEnum.ContextMenu_General_ViewRolesForItem
        Case Enums.Job.GetSystemInformation
          Return FeatureEnum.ContextMenu_Diagnostics_ViewExtendedInformation
        Case Enums.Job.ViewDocumentLog
          Return FeatureEnum.ContextMenu_Document_ViewLog
        Case Enums.Job.GetPermissionLog
          Return FeatureEnum.ContextMenu_General_ViewPermissionLog
        Case Enums.Job.UseAsSource
          Return FeatureEnum.ContextMenu_Document_UseAsSource
        Case Enums.Job.ShowSubscriptions
          Return FeatureEnum.ContextMenu_Subscription_Manage
        Case Enums.Job.OpenNodeForDocument
          Return FeatureEnum.ContextMenu_Document_Locate
        Case Enums.Job.DeleteFromJournal
          Return FeatureEnum.ContextMenu_Document_DeleteFromJournal
        Case Enums.Job.ComposePDF
          Return FeatureEnum.ContextMenu_Document__ComposePdf
        Case Enums.Job.ShowSpecificVersion
          Return FeatureEnum.ContextMenu_Document_Model_ShowSpecificVersion
        ' NotInUse is the value TrackDocumentContextMenu tests for before tracking. Returning it
        ' for unlisted jobs means this method never throws on an unexpected Job value.
        Case Else
          Return FeatureEnum.NotInUse
      End Select

    End Function

#End Region

#End Region

  End Class

End Namespace
