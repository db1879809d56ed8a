' Partial part of the Document class that turns documents into file names and classifies them by
' extension, plus a few static helpers that pass data requests through the provider.
' ReplaceTitleAccordingSetting takes a name pattern from the document type, or else from a user
' setting. It fills the {T}, {V}, {N} and {S} tags, then collects any remaining {Name} tags and
' asks GetFieldValue to resolve them from the document's stored custom data.
' CheckNameInMultipleOperation keeps names unique across one batch through a caller-owned
' dictionary that must be reused for every name in that batch. The status, Excel reference, phrase
' and image-size helpers are independent of each other and keep no shared state.
Option Explicit On
Option Strict On


Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Service
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.SimpleObjects
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Model.Basic
Imports GartaNia.Fundamentals.Model.GartaNiaFileSystem
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Functions
Imports StringHelperFunctions
Imports GartaNia.Fundamentals.Model.Log
Imports System.Xml
Imports System.Drawing

Namespace Model

	''' <summary>
	''' Containes informations about documents
	''' </summary>
	''' <remarks></remarks>
	Partial Public Class Document
		Inherits GartaNiaObject
		Implements Interfaces.Designer.ICustomData
        Implements Fundamentals.Interfaces.Designer.IEditableObject




#Region " Custom name "

		''' <summary>
		''' Friend constructor, so instances of this type are built only inside this assembly; the
		''' provider is handed to the base object.
		''' </summary>
		Friend Sub New(ByVal provider As Provider)
			MyBase.new(provider)
		End Sub

		''' <summary>
		''' Replace tags   in  title and  remove from title bad symbols
		''' </summary>
		''' <param name="document"></param>
		''' <param name="setting"></param>
		''' <param name="versionString"></param>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function ReplaceTitleAccordingSetting(ByVal Document As Document, ByVal Setting As SettingEnum, ByVal versionString As String, Optional ByVal provider As Provider = Nothing) As String

			' Starts empty so that any failure inside the Try, even before a pattern is read,
			' reaches the Title fallback after the Catch.
			Dim equation As String = String.Empty
			Try
                ' The four built-in tags are matched literally and case-sensitively by
                ' String.Replace.
                Dim tagTitle As String = "{T}"

                Dim allDocumentFinedValues As List(Of FieldValuePair)

                Dim versionTag As String = "{V}"
				Dim numberTag As String = "{N}"
				Dim statusTag As String = "{S}"

				'1. getting from category
				'2. set version
				'3. replace tags T,V,N,S
				'4. replace custom field tags with file name safe values

                'Get Equation
				equation = GetEquationFromDocCategories(Document)

				' The document type's pattern wins; only an empty one falls back to the current
				' user's value of the given setting.
				If equation = "" Then
					equation = Settings.AllSettings(Setting).Value(TypeSetting.UserSetting)
				End If


				' The title is capped at 255 characters here, but the fallback after the Catch
				' uses the full title.
				equation = equation.Replace(tagTitle, Document.Title.Substring(0, Math.Min(Document.Title.Length, 255)))
                ' With no version string the {V} tag is left in place, so the brace loop below
                ' treats "V" as a custom field name.
                If versionString IsNot Nothing Then
                    equation = equation.Replace(versionTag, versionString)
                End If
                equation = equation.Replace(numberTag, Document.Number)
                Dim statusString As String = String.Empty
                ' The status title is capped at 50 characters; a missing or empty status makes {S}
                ' vanish instead of staying in the name.
                If Document.DocumentStatus IsNot Nothing AndAlso Not String.IsNullOrEmpty(Document.DocumentStatus.Title) Then
                    statusString = Document.DocumentStatus.Title.Substring(0, Math.Min(Document.DocumentStatus.Title.Length, 50))
                End If
                If Not String.IsNullOrEmpty(statusString) Then
                    equation = equation.Replace(statusTag, statusString)
                Else
                    equation = equation.Replace(statusTag, String.Empty)
                End If


                'Extract custom data
                allDocumentFinedValues = New List(Of FieldValuePair)
                ' Scans a working copy, so removing tags here leaves the real equation untouched
                ' for the replacement pass. Example: "{T}_{Client}" has become "Report_{Client}";
                ' start is 7, the closing brace is at 14, so the Substring reads 14-7-1 = 6
                ' characters, "Client", and then every "{Client}" is cut from the copy.
                Dim equationText = equation
                While equationText.Contains("{")
                    Dim start = equationText.IndexOf("{")
                    ' A "{" with no later "}" makes IndexOf return -1, the Substring length turns
                    ' negative and throws, and the Catch below returns the equation as it stood at
                    ' that point.
                    Dim fieldName = equationText.Substring(start + 1, equationText.IndexOf("}", start + 1) - start - 1).Trim(New Char() {"}"c})
                    allDocumentFinedValues.Add(New FieldValuePair(fieldName, ""))
                    ' Replace removes every occurrence, so a field used twice is queued only once
                    ' and the loop ends when no "{" remains.
                    equationText = equationText.Replace("{" & fieldName & "}", "")
                End While


                ' Without a provider the list comes back with empty values, so every custom tag is
                ' simply removed.
                allDocumentFinedValues = GetFieldValue(allDocumentFinedValues, Document, provider)

                For Each fieldValue In allDocumentFinedValues
                    ' An unresolved field is dropped without padding; a resolved one is cleaned
                    ' for file-name use with "_" as the replacement argument and padded with one
                    ' space on each side.
                    If String.IsNullOrEmpty(fieldValue.Value) Then
                        equation = equation.Replace("{" & fieldValue.FieldName & "}", "")
                    Else
                        Dim companyName As String = Gartania.StringHelperFunctions.String.CorrectFileName(fieldValue.Value, "_")
                        equation = equation.Replace("{" & fieldValue.FieldName & "}", " " & companyName & " ")
                    End If
                Next

            Catch ex As Exception
            End Try
            ' Covers both an empty pattern and a failure that happened before any pattern was
            ' read.
            If equation = String.Empty Then
                equation = Document.Title
            End If
            Return equation
        End Function

        'Get custom fields values
        Public Shared Function GetFieldValue(fieldNames As List(Of FieldValuePair), document As Document, provider As Provider) As List(Of FieldValuePair)
            ' Both early returns hand back the input list unchanged, which leaves every value as
            ' the caller set it.
            If provider Is Nothing Then
                Return fieldNames
            End If
            If document Is Nothing Then
                Return fieldNames
            End If
            ' Only fields of the Unique_Identifier_Key base type are given to the extractor as the
            ' field list.
            Dim fields = GartaNia.Fundamentals.Model.MetaForms.Field.LoadByType(provider, Enums.Designer.BaseFieldType.Unique_Identifier_Key)
            Dim fieldExtractor = New FieldExtractor(document, True, fields)
            fieldExtractor.Provider = provider
            ' Custom data is taken from a fresh load of the stored record by Id, not from the
            ' in-memory document, so unsaved edits are not seen.
            fieldExtractor.LoadCustomData(LoadById(provider, document.Id, False, False, False, False, False, False, False).CustomData)
            ' Values are written into the caller's own FieldValuePair objects, and the same list
            ' is returned.
            For Each parameter In fieldNames
                parameter.Value = fieldExtractor.GetCustomFieldValueByCustomDataNode(parameter.FieldName)
            Next
            Return fieldNames
        End Function

        Public Shared Function GetEquationFromDocCategories(document As Document) As String
            ' The pattern comes from the document type loaded with the True argument; a missing
            ' type throws here and is absorbed by the caller's Try.
            Return document.DocumentType(True).DocumentExportNamePattern
        End Function

        Public Shared Function ReplaceTitleAccordingSetting(ByVal Document As Document, ByVal Setting As SettingEnum) As String
            ' Uses the active version's number for {V} and passes no provider, so custom field
            ' tags are always removed instead of filled.
            Return ReplaceTitleAccordingSetting(Document, Setting, Document.ActiveVersion.Version, Nothing)
        End Function

		''' <summary>
		''' Changing name in multiple update operation for avoid same name
		''' </summary>
		''' <param name="nameList"></param>
		''' <param name="documentName"></param>
		''' <param name="hasExtension"></param>
		''' <remarks></remarks>
		Public Shared Sub CheckNameInMultipleOperation(ByVal nameList As Dictionary(Of String, Integer), ByRef documentName As String, Optional ByVal hasExtension As Boolean = True)
			' The dictionary maps each name already used in the batch to the next suffix number to
			' try for it; without it nothing is checked or recorded.
			If nameList Is Nothing Then
				Return
			End If
			' Example: the dictionary holds "a.docx" with 1, and "a.docx" arrives again. The name
			' splits into "a" and "docx" and becomes "a(1).docx", and the counter for "a.docx"
			' moves to 2; if "a(1).docx" is also taken, the next try is "a(2).docx".
			If nameList.ContainsKey(documentName) Then
				Dim extensionStartsAt = documentName.LastIndexOf("."c)
				Dim extension As String
				Dim displayName As String
				' A dot at index 0, as in ".config", is not taken as an extension start, so the
				' whole name gets the suffix.
				If hasExtension AndAlso extensionStartsAt > 0 Then
					displayName = documentName.Substring(0, extensionStartsAt)
					extension = documentName.Substring(extensionStartsAt + 1, documentName.Length - extensionStartsAt - 1)
				Else
					displayName = documentName
					extension = String.Empty
				End If
				Dim newDocumentName As String
				If String.IsNullOrEmpty(extension) Then
					newDocumentName = displayName & "(" & nameList(documentName) & ")"
				Else
					newDocumentName = displayName & "(" & nameList(documentName) & ")." & extension
				End If
				' The counter stays keyed by the original name, because documentName is reassigned
				' only after the loop.
				nameList(documentName) += 1
				While nameList.ContainsKey(newDocumentName)
					If String.IsNullOrEmpty(extension) Then
						newDocumentName = displayName & "(" & nameList(documentName) & ")"
					Else
						newDocumentName = displayName & "(" & nameList(documentName) & ")." & extension
					End If
					nameList(documentName) += 1
				End While
				documentName = newDocumentName
			End If
			' The name that is finally used, changed or not, is recorded with 1 so that a later
			' copy of it gets "(1)". The loop has made sure this key is new, so Add does not find
			' a duplicate.
			nameList.Add(documentName, 1)
		End Sub

#End Region

#Region " Update states "
		
		''' <summary>
		''' Only the stored field name is lowercased, so the caller must pass fieldName already in
		''' lower case for a match; no match returns Nothing.
		''' </summary>
		Private Function FindMetaFormsField(ByVal fieldName As String, ByVal allMetaFormsFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)) As GartaNia.Fundamentals.Model.MetaForms.Field
			For Each field As GartaNia.Fundamentals.Model.MetaForms.Field In allMetaFormsFields
				If field.Name.ToLower() = fieldName Then
					Return field
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Depth-first walk that strips every attribute from every element at all levels, not only
		''' selected ones; non-element nodes are just descended into.
		''' </summary>
		Private Sub RemoveSpeedIndexAttributesFromCustomDataRecursively(ByVal nodes As XmlNodeList)
			For Each node As XmlNode In nodes
				If TypeOf (node) Is XmlElement Then
					node.Attributes.RemoveAll()
				End If
				If node.HasChildNodes Then
					RemoveSpeedIndexAttributesFromCustomDataRecursively(node.ChildNodes)
				End If
			Next
		End Sub

		''' <summary>
		''' Checks the stored record loaded by Id, not this instance; a failed load, a missing
		''' record or any exception all give False.
		''' </summary>
		Private Function CheckWhetherDocumentIsAlreadyOffice2007() As Boolean
			Try
				Dim doc As Document = LoadById(Provider, Id, False, False, False, False, False, False, False)
				If doc IsNot Nothing Then
					If doc.IsOffice2007Document Then
						Return True
					End If
				End If
			Catch
			End Try
			Return False
		End Function

		Private Sub FillDocumentContent(ByVal sourceFileName As String)
			' A reported size of 0 is treated the same as a missing file.
			If Functions.File.GetFileSize(sourceFileName) = 0 Then
                Throw New SourceFileNoFoundException("Source file not found", sourceFileName)
			End If
			' The path returned by the upload replaces ContentPath, so the document then points at
			' the newly uploaded content.
			Me.ContentPath = DocumentContent.UploadContent(Provider, sourceFileName, Nothing, Nothing, "{0}")
		End Sub

		Private Sub SaveDocumentContent(ByVal destinationFileName As String)
			' Does nothing when there is no content path yet or no destination, so it can be
			' called before any upload.
			If (Not String.IsNullOrEmpty(Me.ContentPath)) AndAlso (Not String.IsNullOrEmpty(destinationFileName)) Then
				DocumentContent.GetContent(Provider, ContentPath, destinationFileName, Nothing, Nothing)
			End If
		End Sub

#End Region

#Region " Old office files "


		Public Shared Function IsOldOfficeDocument(ByVal fileName As String) As Boolean
			' Case-insensitive suffix test on a full file name or path, covering only ".doc",
			' ".xls" and ".ppt".
			Return (fileName.ToLower().EndsWith(".doc")) OrElse (fileName.ToLower().EndsWith(".xls")) OrElse (fileName.ToLower().EndsWith(".ppt"))
		End Function

		Public Shared Function IsOldOfficeDocument(ByVal document As Document) As Boolean
			' Unlike the file-name overload, this one needs Extension stored with its leading dot,
			' since it uses equality and not EndsWith.
			Return (document.Extension.ToLower() = ".doc") OrElse (document.Extension.ToLower() = ".xls") OrElse (document.Extension.ToLower() = ".ppt")
		End Function

		Public Function IsOldOfficeDocument() As Boolean
			Return IsOldOfficeDocument(Me)
		End Function

		''' <summary>
		''' Maps each of the three legacy extensions to its newer form (".doc" to the letter-merge
		''' extension constant); any other input, including one already new, gives an empty string.
		''' </summary>
		Public Shared Function GetOffice2007Extension(ByVal [extension] As String) As String
			Dim newExtension As String = String.Empty
			[extension] = [extension].ToLower()
			If [extension] = ".doc" Then
				newExtension = LetterMergeDocument_Extension
			ElseIf [extension] = ".xls" Then
				newExtension = ".xlsx"
			ElseIf [extension] = ".ppt" Then
				newExtension = ".pptx"
			End If
			Return newExtension
		End Function

		Public Function GetOffice2007Extension() As String
			Return GetOffice2007Extension([Extension])
		End Function


		Public Shared Function GetApplicationName(ByVal [extension] As String) As String
			Dim applicationName = String.Empty
			[extension] = [extension].ToLower()
			' The matches are case-insensitive; an extension that is not listed gives an empty
			' string, not a label.
			Select Case [extension]
				Case ".doc", LetterMergeDocument_Extension, ".docm"
					applicationName = Label.GetLabel("@General_MicrosoftOfficeWord")
				Case ".xls", ".xlsx", ExcelReferencedMacroDocument_Extension, ".csv", ".dqy"
					applicationName = Label.GetLabel("@General_MicrosoftOfficeExcel")
				Case ".ppt", ".pptx"
					applicationName = Label.GetLabel("@General_OfficePowerPoint")
			End Select
			Return applicationName
		End Function

		Public Function GetApplicationName() As String
			Return GetApplicationName(Extension)
		End Function


		Public Shared Function IsLetterMergeDocumentExtension(ByVal [extension] As String) As Boolean
			' Empty or Nothing gives False; otherwise this is a case-insensitive match on the
			' letter-merge extension constant.
			Return Not String.IsNullOrEmpty([extension]) AndAlso [extension].ToLower() = LetterMergeDocument_Extension
		End Function

		Public Shared Function IsLetterMergeSourceDocumentExtension(ByVal [extension] As String) As Boolean
			' Only ".xlsx" counts as a letter-merge source here; other spreadsheet extensions are
			' rejected.
			Return Not String.IsNullOrEmpty([extension]) AndAlso [extension].ToLower() = ".xlsx"
		End Function

#End Region

#Region " ExcelReferences "

		Public Shared Function IsExcelReferencedDocumentExtension(ByVal [extension] As String) As Boolean
			' Accepts ".xlsx" or the macro-enabled constant, in any case.
			Return Not String.IsNullOrEmpty([extension]) AndAlso ([extension].ToLower() = ".xlsx" OrElse [extension].ToLower() = ExcelReferencedMacroDocument_Extension)
		End Function

		Public Shared Function GetTagForOpenedExcelReferencedDocument(ByVal documentId As Integer) As String
			' Example: document 42 gives "#ID42#".
			Return "#ID" & documentId.ToString() & "#"
		End Function

		Public Shared Function GetTagForExcelReferenceLink(ByVal documentId As Integer) As String
			' Example: document 42 gives "#ExcelLink_42#"; the prefix keeps it distinct from the
			' "#ID" tag.
			Return "#ExcelLink_" & documentId.ToString() & "#"
		End Function

		Public Sub UpdateExcelReferences(ByVal referencedIds As GartaNiaObjectList(Of Integer))
			UpdateExcelReferences(Provider, Id, referencedIds)
		End Sub

		''' <summary>
		''' The same null-provider check and delegation to provider.Document is used by every static
		''' loader in this part.
		''' </summary>
		Public Shared Sub UpdateExcelReferences(ByVal provider As Provider, ByVal documentId As Integer, ByVal referencedIds As GartaNiaObjectList(Of Integer))
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.Document.UpdateExcelReferences(documentId, referencedIds)
		End Sub

		Public Function LoadExcelReferences() As GartaNiaObjectList(Of Document)
			Return LoadExcelReferences(Provider, Id)
		End Function

		Public Shared Function LoadExcelReferences(ByVal provider As Provider, ByVal documentId As Integer) As GartaNiaObjectList(Of Document)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Document.LoadExcelReferences(documentId)
		End Function

#End Region

#Region "Phrases"

		Public Shared Function LoadPhrasesByMergeType(ByVal provider As Provider, ByVal mergeType As PhraseMergeTypeEnum) As GartaNiaObjectList(Of Document)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Document.LoadPhrasesByMergeType(mergeType)
		End Function

		''' <summary>
		''' The list is passed on as one string, and its format is whatever provider.Document
		''' expects.
		''' </summary>
		Public Shared Function LoadPhrasesByCustomFieldNameList(ByVal provider As Provider, ByVal customFieldNameList As String) As GartaNiaObjectList(Of Document)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Document.LoadPhrasesByCustomFieldNameList(customFieldNameList)
		End Function

		Public Shared Function LoadPhrasesByIdList(ByVal provider As Provider, ByVal idList As String) As GartaNiaObjectList(Of Document)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.Document.LoadPhrasesByIdList(idList)
		End Function

#End Region

#Region " Apply setting "

		Public Shared Function ApplyStatusSettings(ByVal provider As Provider, ByVal document As Document) As Boolean
			' Acts only on an unsaved document (Id of 0 or less) with no status yet; any other
			' document is left untouched and False is returned. A non-zero minor version means
			' Draft, for example minor 2 gives Draft and minor 0 gives Publish.
			If document.Id <= 0 AndAlso document.Status = 0 Then
				Dim createType As CreateDocumentType
				If document.LatestVersion.MinorVersion > 0 Then
					createType = CreateDocumentType.Draft
				Else
					createType = CreateDocumentType.Publish
				End If
				Return ApplyStatusSettings(provider, document, createType)
			Else
				Return False
			End If
		End Function


		Public Shared Function ApplyStatusSettings(ByVal provider As Provider, ByVal document As Document, ByVal actionType As Global.GartaNia.Fundamentals.Enums.ActionType) As Boolean
			'the action type will be either edit or publish action. there is no other option
			Dim createType As CreateDocumentType
			' For a version not yet saved the action decides, Publish giving Publish and Edit
			' giving Draft; for a saved version the minor number decides as in the overload above.
			If document.LatestVersion.IsNewObject Then
				If actionType = Global.GartaNia.Fundamentals.Enums.ActionType.Publish Then
					createType = CreateDocumentType.Publish
				ElseIf actionType = Global.GartaNia.Fundamentals.Enums.ActionType.Edit Then
					createType = CreateDocumentType.Draft
				End If
			ElseIf document.LatestVersion.MinorVersion > 0 Then
				createType = CreateDocumentType.Draft
			Else
				createType = CreateDocumentType.Publish
			End If
			Return ApplyStatusSettings(provider, document, createType)
		End Function

		Public Shared Function ApplyStatusSettings(ByVal provider As Provider, ByVal document As Document, ByVal createType As CreateDocumentType) As Boolean
			If document Is Nothing Then
				Return False
			ElseIf document.DocumentType(True) IsNot Nothing AndAlso document.DocumentType(True).DefaultStatus > 0 Then
				document.Status = document.DocumentType(True).DefaultStatus
				Return True
			Else
				Dim defaultStatus As DocumentStatus = Nothing
				If createType = CreateDocumentType.Draft Then
					defaultStatus = DocumentStatus.LoadByUniqueStatus(provider, Enums.DocumentStatusProperty.Default_FOR_DRAFT)
				ElseIf createType = CreateDocumentType.Publish Then
					defaultStatus = DocumentStatus.LoadByUniqueStatus(provider, Enums.DocumentStatusProperty.Default_FOR_PUBLISH)
				End If
				' Returns True only when a status was actually assigned; no matching status row
				' leaves Status unchanged.
				If defaultStatus IsNot Nothing Then
					document.Status = defaultStatus.DocumentStatusId
					Return True
				Else
					Return False
				End If
			End If
		End Function

#End Region

#Region " Exif "

		Public Shared Function ExifTagsSupported(ByVal [extension] As String) As Boolean
			' Empty or Nothing gives False; otherwise only JPEG and TIFF extensions in any case
			' give True.
			If String.IsNullOrEmpty([extension]) Then
				Return False
			End If
			[extension] = [extension].ToLower()
			Return [extension] = ".jpg" OrElse [extension] = ".jpeg" OrElse [extension] = ".tiff" OrElse [extension] = ".tif"
		End Function

		Public Function ExifTagsSupported() As Boolean
			Return ExifTagsSupported(Me.Extension)
		End Function

#End Region

#Region " Image resize "

		''' <summary>
		''' Returns size of image which should be read for resizing from original image file
		''' </summary>
		''' <param name="imageWidth">Original image width</param>
		''' <param name="imageHeight">Original image height</param>
		''' <param name="desiredWidth">Desired image width</param>
		''' <param name="desiredHeight">Desired image height</param>
		''' <param name="imageSizeType">Type of image width resizing</param>
		''' <returns>Size of original image which should be read</returns>
		''' <remarks></remarks>
		Public Shared Function GetSupportedImageSize(ByVal imageWidth As Integer, ByVal imageHeight As Integer, ByVal desiredWidth As Integer, ByVal desiredHeight As Integer, ByVal imageSizeType As ImageResizing) As Size
			' Crop always yields a square, so a non-square desired size is rejected before any
			' lookup.
			If imageSizeType = ImageResizing.Crop AndAlso desiredHeight <> desiredWidth Then
				Throw New Exception("Non-square cropped image requested")
			End If
			Dim originalImageSize As New Size(imageWidth, imageHeight)
			Dim desiredImageSize As New Size(desiredWidth, desiredHeight)
			Select Case imageSizeType
				Case ImageResizing.Crop
					For Each supportedSize As Integer In SupportedImageSizeCrop
						' Takes the first entry in list order that reaches the desired width or
						' either image side, so an image smaller than the desired size is not read
						' any larger than needed.
						If supportedSize >= desiredWidth OrElse supportedSize >= imageWidth OrElse supportedSize >= imageHeight Then
							Return New Size(supportedSize, supportedSize)
						End If
					Next
					' When no entry qualifies, the last entry of the list is used.
					Return New Size(SupportedImageSizeCrop(SupportedImageSizeCrop.Count - 1), SupportedImageSizeCrop(SupportedImageSizeCrop.Count - 1))
				Case ImageResizing.Fit
					For Each supportedSize As Integer In SupportedImageSizeFit
						Dim resizedSize As Size = CalculatePreviewSize(supportedSize, originalImageSize)

						' Fit stops at the first entry whose preview reaches the desired width or
						' height, or which already covers the whole original image.
						If resizedSize.Width >= desiredImageSize.Width OrElse resizedSize.Height >= desiredImageSize.Height _
							OrElse (supportedSize >= imageWidth AndAlso supportedSize >= imageHeight) Then
							Return New Size(supportedSize, supportedSize)
						End If
					Next
					Return New Size(SupportedImageSizeFit(SupportedImageSizeFit.Count - 1), SupportedImageSizeFit(SupportedImageSizeFit.Count - 1))
				Case ImageResizing.Cover
					For Each supportedSize As Integer In SupportedImageSizeFit
						Dim resizedSize As Size = CalculatePreviewSize(supportedSize, originalImageSize)

						' Cover needs both sides reached. Example: a 4000x3000 image with desired
						' 300x300; an entry of 256 previews as 256x192 and fails, while 512
						' previews as 512x384 and returns 512x512.
						If resizedSize.Width >= desiredImageSize.Width AndAlso resizedSize.Height >= desiredImageSize.Height Then
							Return New Size(supportedSize, supportedSize)
						End If
					Next
					Return New Size(SupportedImageSizeFit(SupportedImageSizeFit.Count - 1), SupportedImageSizeFit(SupportedImageSizeFit.Count - 1))
				Case Else
					Throw New Exception(String.Format("There is no such image size type '{0}'", imageSizeType.ToString()))
			End Select
		End Function

		Private Shared Function CalculatePreviewSize(ByVal side As Integer, ByVal imageSize As Size) As Size
			' Scales so that the longer side equals side and keeps the aspect ratio. Example:
			' 4000x3000 with side 512 gives k = 1.333, so the width is 512 and the height is
			' CInt(512 / 1.333) = 384; a square image gives side by side.
			Dim k = CDbl(imageSize.Width) / CDbl(imageSize.Height)
			Dim resultSize As New Size
			resultSize.Width = If(imageSize.Width >= imageSize.Height, side, CInt(side * k))
			resultSize.Height = If(imageSize.Width <= imageSize.Height, side, CInt(side / k))
			Return resultSize
		End Function

#End Region

#Region " File Naming "

        Public Function GetSettingEnumForFileName(ByVal pathType As PathType) As SettingEnum
            ' Both the draft view paths share one setting, as do both published view paths.
            Select Case pathType
                Case PathType.CheckOut
                    Return SettingEnum.Document_Title_Edit
                Case PathType.SpecificVersionDraft, PathType.ReadOnlyDraft
                    Return SettingEnum.Document_Title_ViewDraft
                Case PathType.SpecificVersionPublished, PathType.ReadOnlyPublished
                    Return SettingEnum.Document_Title_ViewPublished
                Case PathType.SendTo
                    Return SettingEnum.Document_Title_SendTo
                Case PathType.DigitalMail
                    Return SettingEnum.MailCopyDocuments
                Case PathType.DigitalMailAttachment
                    Return SettingEnum.MailSendToDocuments
            End Select
            ' Nothing here becomes the enum's zero value for path types that are not listed.
            Return Nothing
        End Function

		Public Function GetEquationForFileName(ByVal pathType As PathType) As String
			Dim equation As String = Nothing
			Try
				' The mail cases read the admin value of a freshly loaded setting, while the other
				' cases go through the Setting.Values getters.
				Select Case pathType
					Case PathType.CheckOut
						equation = Setting.Values.GetDocument_Title_Edit()
					Case PathType.SpecificVersionDraft, PathType.ReadOnlyDraft
						equation = Setting.Values.GetDocument_Title_ViewDraft()
					Case PathType.SpecificVersionPublished, PathType.ReadOnlyPublished
						equation = Setting.Values.GetDocument_Title_ViewPublished()
					Case PathType.SendTo
						equation = Setting.Values.GetDocument_SendToDocumetnts()
					Case PathType.DigitalMail
						Dim settingValue = Setting.Value.LoadById(Provider, SettingEnum.MailCopyDocuments)
						If settingValue IsNot Nothing Then
							equation = settingValue(TypeSetting.AdminSetting)
						Else : equation = String.Empty
						End If
					Case PathType.DigitalMailAttachment
						Dim settingValue = Setting.Value.LoadById(Provider, SettingEnum.MailSendToDocuments)
						If settingValue IsNot Nothing Then
							equation = settingValue(TypeSetting.AdminSetting)
						Else : equation = String.Empty
						End If
				End Select

			Catch ex As Exception
				' Failures are logged to the client log and not thrown, so the caller receives an
				' empty string.
				LogException.LogFromClient(Provider, ex.ToString, True)
			End Try
			If equation Is Nothing Then
				Return String.Empty
			End If
			Return equation
		End Function

        Public Function GetFileName(ByVal pathType As PathType, ByVal version As String, license As License.License, Optional ByVal userTemplatePath As String = "", Optional ByVal documentExtension As String = "", Optional ByVal isLetterMergeSource As Boolean = False) As String
            Dim value = Settings.AllSettings(GetSettingEnumForFileName(pathType)).Value
            ' Both operands are Booleans, so the non-short-circuit Or gives the same result as
            ' OrElse here.
            Dim isDigital As Boolean = pathType = PathType.DigitalMail Or pathType = PathType.DigitalMailAttachment
            ' Naming tags are always applied and the cut length is fixed at 50 on this path.
            Return GetFileName(value, version, userTemplatePath, documentExtension, isLetterMergeSource, license, isDigital, False, 50)
        End Function

		Public Function GetFileName(ByVal settingValue As Model.Setting.Value, ByVal version As String, ByVal userTemplatePath As String, ByVal documentExtension As String, ByVal isLetterMergeSource As Boolean, ByVal license As License.License, ByVal isDigitalMailDocument As Boolean, Optional ByVal ignoreNamingTags As Boolean = False, Optional ByVal cutLength As Integer = 50) As String
			Dim pattern As String = Nothing
			If settingValue IsNot Nothing Then
				' Only the user value of the setting is used; a missing setting or value becomes
				' an empty pattern before the string-pattern overload is called.
				pattern = settingValue(TypeSetting.UserSetting)
			End If
			If pattern Is Nothing Then
				pattern = String.Empty
			End If
			Return GetFileName(pattern, version, userTemplatePath, documentExtension, isLetterMergeSource, license, isDigitalMailDocument, ignoreNamingTags, cutLength)
		End Function

#End Region

#Region " Debug info "

        ''' <summary>
        ''' Per-instance list of HTML element names, mostly block-level elements, plus br and img.
        ''' </summary>
        Private HtmlBlockElements As String() = {
            "h1", "h2", "h3",
            "h4", "h5", "h6",
            "p", "ol", "ul",
            "li", "table", "tr",
            "th", "td", "blockquote",
            "hr", "address", "pre",
            "form", "div", "br",
            "isindex", "img"}


#End Region

#Region " Other implementation "

        Public _DebugGetString As String = String.Empty
        Public _DebugGuidAndTimeCreate As String = String.Empty


		Public _Debug_CommentForDocument As String = String.Empty

#End Region



#Region " Normal Properties Implementation "
        Private _LatestActiveVersion_Approved As Boolean = False

#End Region

	End Class

End Namespace
