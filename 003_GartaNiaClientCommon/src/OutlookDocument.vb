' Builds and edits the archive document model that stands for an Outlook message or attachment
' waiting to be imported. A derived class supplies the Document. UpdateDocument fills it from the
' Mail: title fallbacks, a responsible part, parts matched from addresses, and the document type
' of the enclosing OutlookLocation. CreateDocument wraps a new model around that step. Custom data
' is an XML string: for messages it is built from the address, subject and date fields, and for
' attachments it comes from EXIF extraction on a temporary copy of the file, through a shared
' helper created on first use. Edit copies the document through the location, shows the edit form,
' and on OK writes the changes back to this item and its unmodified children.
#Region "Imports"

Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MetaForms.Field
Imports GartaNia.Fundamentals.Model.Part
Imports System.IO
Imports System.Text.RegularExpressions
Imports Gartania.AsposeFunctions
Imports ImageHelperFunctions
Imports System.Globalization
Imports GartaNia.Fundamentals.Model.ImageMetadata
Imports GartaNia.Functions
Imports GartaNia.Client.APO.Mail.Attachment
Imports Outlook = Microsoft.Office.Interop.Outlook

#End Region

''' <summary>
''' Base for items that each become one archive document; Document is supplied by each subclass, and
''' most members here read or write through it.
''' </summary>
Public MustInherit Class OutlookDocument
    Inherits OutlookItem

    'Holds the Exif Extractor
#Region "Fields"

    ''' <summary>
    ''' One EXIF helper serves all instances; it is created on first use by the ExifFieldsHelper
    ''' property and emptied by ClearSharedCachedData.
    ''' </summary>
    Private Shared _ExifFieldsHelper As ExifFieldsHelper

    Private _ArchivedDocumentId As Integer = 0
    ''' <summary>
    ''' Guards UpdateDocumentParts so that address-matched parts are added at most once per item,
    ''' even when the document is updated again.
    ''' </summary>
    Private _HasPartsBeenUpdated As Boolean = False

#End Region

#Region "Constructors"

    Public Sub New(ByVal parentItem As OutlookItem)
        MyBase.New(parentItem)
    End Sub 'New

    Public Sub New()
        MyBase.New()
    End Sub 'New

#End Region

#Region "Properties"

    ''' <summary>
    ''' The document for this item
    ''' </summary>
    Public MustOverride Property Document(Optional ByVal fillCustomData As Boolean = False) As Fundamentals.Model.Document

    ''' <summary>
    ''' Access to the location the document will be imported into
    ''' </summary>
    Public ReadOnly Property Location() As OutlookLocation
        Get
            ' Walks up the parent chain from this item and stops at the first OutlookLocation;
            ' Nothing is returned when the chain ends without one.
            Dim currentItem As OutlookItem = Me

            While currentItem IsNot Nothing AndAlso Not TypeOf currentItem Is OutlookLocation
                currentItem = currentItem.Parent
            End While

            Return CType(currentItem, OutlookLocation)
        End Get
    End Property

    Public Property Title() As String
        Get
            'Return the title of the document
            If Document IsNot Nothing Then
                ' Document is read anew on each access, so in a subclass that builds it lazily,
                ' the first read of Title creates it. A missing document or title gives an empty
                ' string, and the setter ignores the value when there is no document.
                If Document.Title IsNot Nothing Then
                    Return Document.Title
                End If
            End If

            Return String.Empty
        End Get
        Set(ByVal Value As String)
            If Document IsNot Nothing Then
                Document.Title = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns or sets the extension for the document without the period: doc,xls,txt, etc...
    ''' </summary>
    ''' <value></value>
    ''' <returns>The extension for the document</returns>
    Public Property Extension() As String
        Get
            'Return the extension of the document
            If Document IsNot Nothing Then
                ' Same fallback as Title: no document or no extension gives an empty string, and
                ' the setter does nothing without a document.
                If Document.Extension IsNot Nothing Then
                    Return Document.Extension
                End If
            End If

            Return String.Empty
        End Get
        Set(ByVal Value As String)
            If Document IsNot Nothing Then
                Document.Extension = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets a shared exif extractor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared ReadOnly Property ExifFieldsHelper() As ExifFieldsHelper
        Get
            ' Created with the application provider the first time it is needed; later calls reuse
            ' the same instance, and only its cache is ever cleared.
            If _ExifFieldsHelper Is Nothing Then
                _ExifFieldsHelper = New ExifFieldsHelper(MyApplication.Provider)
            End If

            Return _ExifFieldsHelper
        End Get
    End Property

    Public Property ArchivedDocumentId() As Integer
        Get
            Return _ArchivedDocumentId
        End Get
        Set(ByVal value As Integer)
            _ArchivedDocumentId = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Shared Sub ClearSharedCachedData()
        ' There is nothing to clear if no attachment EXIF extraction has run yet, because the
        ' helper is only created on first use.
        If _ExifFieldsHelper IsNot Nothing Then
            _ExifFieldsHelper.ClearCachedData()
        End If
    End Sub 'ClearSharedCachedData

    Private Function SubStringBetween(ByVal str As String) As String
        ' Takes the text between the first '(' and the last ')', so 'A (x)' gives 'x'. Callers
        ' must pass entries with a '(' that comes before a ')', since the indexes go straight into
        ' Substring.
        Dim startIndex As Integer = str.IndexOf("(")
        Dim lastIndex As Integer = str.LastIndexOf(")")

        Return str.Substring(startIndex + 1, lastIndex - startIndex - 1)
    End Function 'SubStringBetween

    Public Function GetEmailLDAPList(ByVal fullString As String) As List(Of String)
        Dim l As List(Of String) = New List(Of String)

        ' Splits on ';' and drops blank entries, so 'A (x);B (y); ' yields x and y; every other
        ' entry goes through SubStringBetween and must therefore contain parentheses.
        Dim ss As String() = fullString.Split(";"c)
        For Each str As String In ss
            If str.Trim() <> "" Then
                l.Add(SubStringBetween(str))
            End If
        Next

        Return l
    End Function 'GetEmailLDAPList

    Public Function ChangeAddressString(ByVal emailString As String,
                                        ByVal outlookEmailAddressAdd As Boolean) As String
        ' Matches a plain address of word characters, dots and hyphens, followed by one or more
        ' dotted parts of two or three characters; only bracketed text matching it is removed.
        Dim IsEmaiRgx As New Regex("^([\w\.\-]+)@([\w\-]+)((\.(\w){2,3})+)$")

        Dim temp As String
        Dim StartIndex As Integer
        Dim EndIndex As Integer

        ' When the setting asks for addresses to be kept, the input is returned unchanged, even
        ' when it is Nothing.
        If outlookEmailAddressAdd = True Then
            Return emailString
        End If

        If emailString Is Nothing Then
            Return ""
        End If

        ' Each ';' entry is handled on its own and re-joined with '; ', so a non-empty result
        ' always ends in '; '. Empty entries are dropped, but entries of only spaces are kept.
        Dim ss As String() = emailString.Split(";"c)
        Dim newStr As String = ""

        For Each aStr As String In ss
            If aStr <> "" Then
                ' The last pair of parentheses is used. For 'Team (x)' the indexes are 5 and 7, so
                ' temp is Substring(6, 1) = 'x'; if that text matches the regex, Remove(5, 3)
                ' strips '(x)' and Trim leaves 'Team'.
                StartIndex = aStr.LastIndexOf("("c)
                EndIndex = aStr.LastIndexOf(")"c)
                ' Entries without both parentheses, or whose bracketed text is not an address, are
                ' passed through untouched.
                If (StartIndex < 0) OrElse (EndIndex < 0) Then
                    newStr += aStr + "; "
                Else
                    temp = aStr.Substring(StartIndex + 1, EndIndex - StartIndex - 1)
                    If IsEmaiRgx.Match(temp).Success = True Then
                        newStr += aStr.Remove(StartIndex, EndIndex - StartIndex + 1).Trim() + "; "
                    Else
                        newStr += aStr + "; "
                    End If
                End If
            End If
        Next

        Return newStr
    End Function 'ChangeAddressString

    Private Sub UpdateDocumentParts(document As Fundamentals.Model.Document, ByVal email As Mail)
        ' Once parts have been copied, this item skips the lookup. When the setting is off the
        ' flag stays False, so a later call checks the setting again.
        If _HasPartsBeenUpdated Then
            Exit Sub
        End If
        If Settings.GetBooleanSettingValueFromDropDown(Setting.SettingEnum.AutoCopySelectedPartsForEmailMessages) Then
            ' Loads the parts linked to the addresses in the mail's to/from string; a Nothing
            ' result adds nothing but still marks the step as done.
            Dim parts As GartaNiaObjectList(Of Fundamentals.Model.Part.Part) = Fundamentals.Model.Part.Part.LoadByEmailList(MyApplication.Provider, email.ToFromAddressString)
            If Not parts Is Nothing Then
                document.Parts.AddRange(parts)
            End If
            _HasPartsBeenUpdated = True
        End If
    End Sub

    Private Shared Function IsFileDirectlyInFolder(ByVal filePath As String, ByVal folderPath As String) As Boolean
        ' Both paths are made absolute, the folder loses any trailing separator, and the two are
        ' compared ignoring case, so a name that resolves into another directory fails the check.
        Dim fullFolder As String = IO.Path.GetFullPath(folderPath).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        Dim fileFolder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(filePath))
        Return String.Equals(fullFolder, fileFolder, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function IsFullURL(ByVal url As String) As Boolean
        Dim urlRgx = New Regex("^(http|https)://.*$")
        Return urlRgx.IsMatch(url)
    End Function

    Public Sub GetCustomDataAndDateTaken(ByVal email As Mail,
                                         ByVal outlookEmailAddressAdd As Boolean,
                                         ByRef xmlCustomData As String, ByRef dateTaken As Nullable(Of DateTime))
        'Makes the custom data XML for this document
        xmlCustomData = String.Empty
        dateTaken = Nothing
        ' Attachments use the EXIF overload; for them the mail and the address setting play no
        ' part.
        If TypeOf Me Is OutlookDocumentAttachmentClass Then
            GetCustomDataAndDateTaken(xmlCustomData, dateTaken)
            Return
        End If

        Dim customdatafrom As String
        ' Unsent items get an empty sender here and, below, no sent/received date element.
        If email.Sent Then
            customdatafrom = GartaNiaObject.PrepareForXmlInsertion(email.From)
        Else
            customdatafrom = ""
        End If

        Dim DatesentReceived As String
        If email.Sent Then
            ' The date is stored as a UTC OLE Automation number formatted with the invariant
            ' culture, so the stored text does not depend on the machine's time zone or decimal
            ' separator.
            DatesentReceived = "<outlooksentreceiveddate>" + GartaNiaObject.PrepareForXmlInsertion((email.SentReceivedDate.ToUniversalTime().ToOADate().ToString(CultureInfo.InvariantCulture()))) + "</outlooksentreceiveddate>"
        Else
            DatesentReceived = ""
        End If

        ' Each field except the sender has its bracketed addresses stripped (unless the setting
        ' keeps them) and is then escaped; the sender was escaped before stripping. On this path
        ' dateTaken stays Nothing.
        xmlCustomData = "<customdata><row />" +
                   "<outlookbcc>" + GartaNiaObject.PrepareForXmlInsertion(ChangeAddressString(email.BCC, outlookEmailAddressAdd)) + "</outlookbcc>" +
                   "<outlookcc>" + GartaNiaObject.PrepareForXmlInsertion(ChangeAddressString(email.CC, outlookEmailAddressAdd)) + "</outlookcc>" +
                   "<outlookfrom>" + ChangeAddressString(customdatafrom, outlookEmailAddressAdd) + "</outlookfrom>" +
                   "<outlookto>" + GartaNiaObject.PrepareForXmlInsertion(ChangeAddressString(email.[To], outlookEmailAddressAdd)) + "</outlookto>" +
                   "<outlooksubject>" + GartaNiaObject.PrepareForXmlInsertion(ChangeAddressString(email.SubjectFixed, outlookEmailAddressAdd)) + "</outlooksubject>" +
                   "<outlooktofrom>" + GartaNiaObject.PrepareForXmlInsertion(ChangeAddressString(email.ToFrom, outlookEmailAddressAdd)) + "</outlooktofrom>" +
                   DatesentReceived +
               "</customdata>"
    End Sub 'GetCustomDataAndDateTaken

    ''' <summary>
    ''' Creates the custom data for this document
    ''' </summary>
    ''' <param name="xmlCustomData"></param>
    ''' <remarks>The custom data is created with the apostrophes converted to &apos; values </remarks>
    Public Sub GetCustomDataAndDateTaken(ByRef xmlCustomData As String, ByRef dateTaken As Nullable(Of DateTime))
        'Makes the custom data XML for this document
        xmlCustomData = String.Empty
        ' Both outputs start empty and stay that way for items that are not attachments, for
        ' attachments without an Outlook attachment, and for file types without EXIF support.
        dateTaken = Nothing
        If TypeOf Me Is OutlookDocumentAttachmentClass Then
            'Update the exif data/ custom data if available
            Try
                Dim attachmentDocument As OutlookDocumentAttachmentClass = CType(Me, OutlookDocumentAttachmentClass)
                If attachmentDocument.Attachment IsNot Nothing AndAlso Me.Document.ExifTagsSupported() Then
                    'Use the existing exif data if present
                    If Not String.IsNullOrEmpty(attachmentDocument.ExifCustomData) Then
                        xmlCustomData = attachmentDocument.ExifCustomData
                    Else
                        'Create the exif data
                        If ExifFieldsHelper.StoredImageRules.Count > 0 Then

                            'Create a temporary file to save the attachment to
                            Dim tempDirName As String = IO.Path.Combine(IO.Path.GetTempPath, System.Guid.NewGuid.ToString)
                            Functions.File.CheckExistsOrCreateFolder(tempDirName)

                            Dim tempFilePathName As String = IO.Path.Combine(tempDirName, IO.Path.GetFileName(attachmentDocument.Attachment.OutlookAttachment.FileName))
                            ' If the combined path would not sit directly in that folder, the
                            ' folder is removed and the method returns with empty outputs.
                            If Not IsFileDirectlyInFolder(tempFilePathName, tempDirName) Then
                                Functions.File.DeleteFolder(tempDirName, "")
                                Return
                            End If
                            ' Clears any leftover file of that name before saving.
                            Functions.File.DeleteFile(tempFilePathName, "")

                            Try
                                'Save the attachment as a file and get the exif information as custom data
                                attachmentDocument.Attachment.OutlookAttachment.SaveAsFile(tempFilePathName)
                                ' Fills both outputs from the saved copy, then caches the XML on
                                ' the attachment for later calls.
                                ExifFieldsHelper.GetCustomDataAndDateTaken(tempFilePathName, xmlCustomData, dateTaken)
                                attachmentDocument.ExifCustomData = xmlCustomData
                            Catch ex As Exception
                                ' A failed save or extraction is logged and leaves the outputs as
                                ' they were at that moment; the Finally block removes the file and
                                ' folder in every case.
                                LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
                            Finally
                                'Clean up the temp file
                                Functions.File.DeleteFile(tempFilePathName, "")
                                Functions.File.DeleteFolder(tempDirName, "")
                            End Try


                        End If
                    End If
                End If
            Catch
            End Try

        End If
    End Sub

    Public Function CreateDocument(ByVal email As Mail, ByVal fillCustomData As Boolean) As Fundamentals.Model.Document
        ' Without a provider no model can be created, and callers receive Nothing.
        If MyApplication.Provider Is Nothing Then
            Return Nothing
        End If

        Dim document As Fundamentals.Model.Document = document.Create(MyApplication.Provider)

        ' The new model is filled in place; see UpdateDocument.
        UpdateDocument(document, email, fillCustomData)

        Return document
    End Function

    Public Sub UpdateDocument(ByRef document As Fundamentals.Model.Document,
                              ByVal email As Mail,
                              ByVal fillCustomData As Boolean)

        ' Message documents take their extension from a setting and are flagged as having
        ' attachments only when there are some and they are not embedded. This runs before the
        ' mail check below, so it also applies in the 'No email' case.
        If TypeOf Me Is OutlookDocumentEmail Then
            Dim OutlookExtensionMainMessageString As String = Gartania.Fundamentals.Model.Setting.Values.GetOutlookExtensionMainMessageString()

            document.Extension = OutlookExtensionMainMessageString
            If Not email Is Nothing Then
                document.HasAttachment = ((email.AttachmentsCount > 0) AndAlso (Not email.AttachmentsEmbedded))
            End If
        End If

        ' A missing mail, Outlook item or enclosing location leaves a placeholder title and skips
        ' all the steps below.
        If email Is Nothing OrElse email.Email Is Nothing OrElse Location Is Nothing Then
            document.Title = "No email"
            Exit Sub
        End If

        Dim spaceAsChar160 As Char = Chr(160)

        'Otherwise the mark<time stamp> function does not work correctly.
        document.Description = ""
        document.FirstInstance = False

        'Custom data
        Dim xmlCustomData As String = ""

        If fillCustomData Then
            ' This dropdown setting decides whether bracketed addresses are kept; Yes makes
            ' ChangeAddressString return each field unchanged.
            Dim outlookEmailAddressAdd As Boolean = (CType(Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.OutlookEmailAddress).Value, Setting.DropDownValueNew).Value(Nothing) = Setting.SettingDropDownItemNew.Yes)

            ' document.DateTaken is a property passed ByRef, so Visual Basic writes the result
            ' back into it after the call.
            GetCustomDataAndDateTaken(email, outlookEmailAddressAdd, xmlCustomData, document.DateTaken)
        End If

        'Parts from email address fields
        UpdateDocumentParts(document, email)

        'Add custom data to the document
        document.CustomData = xmlCustomData

        ' Messages take the document type of their location; attachments keep the type assigned
        ' through their own DocumentTypeId.
        If Not (TypeOf Me Is OutlookDocumentAttachmentClass) Then
            document.DocumentTypeId = Location.DocumentTypeId
        End If

        document.Type = Fundamentals.Enums.DocumentType.UploadedDocument
        ' EntryID ties the document to the Outlook item; the checkout is cleared and the current
        ' user becomes responsible.
        document.EntryId = email.EntryID
        document.CheckOutToId = 0
        document.Responsible = MyApplication.Provider.UserId

        'Add a Responsible part to the document
        Dim responsiblePart As UserPart = CreateResponsiblePart()
        ' Each call appends one new responsible part for the current user.
        document.Parts.Add(responsiblePart)

        'Get the subject of the email, if no subject exists, then the display name
        Dim DisplayName As String
        ' The title falls back from the trimmed subject to the display name, then to the sender
        ' name, then to an empty string.
        If Not String.IsNullOrEmpty(email.SubjectFixed) Then
            DisplayName = email.SubjectFixed.Trim()
        Else
            If Not String.IsNullOrEmpty(email.DisplayName) Then
                DisplayName = email.DisplayName.Trim()
            Else
                If Not String.IsNullOrEmpty(email.SenderName) Then
                    DisplayName = email.SenderName.Trim()
                Else
                    DisplayName = ""
                End If
            End If
        End If

        document.Title = DisplayName
        document.LinkType = LinkType.None
        document.DocumentStoreId = 1

        ' Item kind is recorded only for items that are not attachments.
        If Not (TypeOf Me Is OutlookDocumentAttachmentClass) Then
            document.OutlookItemKind = email.ItemKind
        End If
    End Sub

    ''' <summary>
    ''' Builds a user part that points at the current user; the form field name and id are set only
    ''' when a responsible form field exists, and are otherwise left unset.
    ''' </summary>
    Public Shared Function CreateResponsiblePart() As UserPart
        'Creates a responsible part for the current document
        Dim responsiblePart As UserPart = UserPart.Create(MyApplication.Provider)
        responsiblePart.TableId = TableId.UserTable
        responsiblePart.PartTableId = TableId.DocumentPartTable
        responsiblePart.PartRecordId = MyApplication.Provider.UserId
        responsiblePart.DisplayName = MyApplication.Provider.CurrentUser.UserName
        Dim responsibleField As MetaForms.Field = MetaForms.Field.ResponsibleFormField(MyApplication.Provider)
        If responsibleField IsNot Nothing Then
            responsiblePart.FieldName = responsibleField.Name
            responsiblePart.FormFieldId = responsibleField.FieldId
        End If

        Return responsiblePart
    End Function

    Public Enum ImportResult
        Success
        Failure
        Warning
    End Enum

    Public Function Edit() As Boolean
        Dim document As Fundamentals.Model.Document

        ' Only the first edit refreshes the mail properties, NeedImport among them; the flag set
        ' here makes later edits skip that step.
        If Not ObjectIsModified Then
            'Update the email properties, the Needimport field in particular should be updated
            If TypeOf Me Is OutlookDocumentEmail Then
                CType(Me, OutlookDocumentEmail).Email.FillEmailProperties(String.Empty)
            ElseIf TypeOf Me Is OutlookDocumentAttachmentClass Then
                CType(Me, OutlookDocumentAttachmentClass).Attachment.Email.FillEmailProperties(String.Empty)
            End If

            ObjectIsModified = True
        End If

        ClearCustomFields()
        ' An attachment with a valid target node for its action passes that node to
        ' CopyDocumentToEdit, and other items pass Nothing. Document(True) makes sure custom data
        ' is filled before copying.
        If TypeOf Me Is OutlookDocumentAttachmentClass AndAlso CType(Me, OutlookDocumentAttachmentClass).ParentNodeIsSet Then
            Dim outlookDocuent As OutlookDocumentAttachmentClass = CType(Me, OutlookDocumentAttachmentClass)
            document = Location.CopyDocumentToEdit(Me.Document(True), outlookDocuent.ParentNode)
        Else
            document = Location.CopyDocumentToEdit(Me.Document(True), Nothing)
        End If
        If TypeOf Me Is OutlookDocumentAttachmentClass Then
            ' Attachments carry their own document type; their DocumentTypeId setter also stores
            ' it in the base value read here.
            document.DocumentTypeId = DocumentTypeId
        End If

        Dim editActionType As ActionModel.Action.ActionType = Nothing
        ' Only an OK result copies changes back. Any other result returns False and leaves this
        ' item's document as it was, although the modified flag set above remains.
        If Client.CommonDocumentAction.Document_Edit(document, Nothing, 0, True, False, Nothing, True, False, editActionType, Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.Edit, False, False, Nothing, False) = DialogResult.OK Then
            document.SuppressSettingDefaultValues = True 'Otherwise any default setting values are applied to the changes in the edit form

            ' Changes go from the edited copy into this item's own document, together with the
            ' custom fields.
            DocumentHelper.CopyAllDocumentProperties(document, Me.Document, Me.CustomFields)

            'Must also update any child items
            For Each child As OutlookDocument In ChildItems
                If Not child.ObjectIsModified Then
                    DocumentHelper.MergeDocumentProperties(Me.Document, child.Document, Me.CustomFields, True, True, True)
                End If
                child.ObjectIsModified = True
            Next

            Return True
        End If

        Return False
    End Function

#End Region

End Class
