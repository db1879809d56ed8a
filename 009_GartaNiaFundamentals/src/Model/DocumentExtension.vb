' Models one registered file extension with its per-extension settings, stores it as XML
' attributes, and passes save, delete and lookup calls on to the provider's DocumentExtension
' store. Shared helpers classify an extension string. GetFileType and GetExtensionImage run
' ordered, case-insensitive checks, and GetImage turns the resulting ExtensionImage plus the
' shortcut and locked flags into a concrete 16x16 image. Several of these checks go through
' IsExtensionInGroup, which reads the extension lists that the shared constructor fills once
' before any shared member is used. The attribute names written by AddDataToXml match those read
' by ExtractDataFromXml, so the two must change together.
Imports GartaNia.Fundamentals.Enums
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace Model
	''' <summary>
	''' Code outside this assembly can't call New, so it obtains instances through Create, FromXml
	''' or the Load methods instead.
	''' </summary>
	Public Class DocumentExtension
		Inherits GartaNiaObject

#Region "Constructors"
		''' <summary>
		''' Hands the provider to the base, and the CRUD members later reach it through Provider. No
		''' null check happens here, so Create and both FromXml overloads check the provider before
		''' they construct.
		''' </summary>
		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region


#Region "Properties"
		''' <summary>
		''' Zero acts as "no record" for LoadById, which returns Nothing for 0 without querying the
		''' store. Create leaves the id at 0.
		''' </summary>
		Private _DocumentExtensionId As Integer
		Public Property DocumentExtensionId() As Integer
			Get
				Return _DocumentExtensionId
			End Get
			Set(ByVal value As Integer)
				_DocumentExtensionId = value
			End Set
		End Property

		''' <summary>
		''' Upper length for Extension, exposed for callers. The property itself stores whatever
		''' value it is given.
		''' </summary>
		Public Const ExtensionMaxLength As Integer = 100
		Private _Extension As String
		''' <summary>
		''' Stored exactly as given, including case. Every lookup in this class lowercases before
		''' comparing, so ".DOCX" and ".docx" classify the same. All shared lists and Select cases
		''' spell extensions with the leading dot, so "docx" without it matches none of them.
		''' </summary>
		Public Property [Extension]() As String
			Get
				Return _Extension
			End Get
			Set(ByVal value As String)
				_Extension = value
			End Set
		End Property

		''' <summary>
		''' Upper length for DisplayName, exposed for callers. The property stores any value as
		''' given.
		''' </summary>
		Public Const DisplayNameMaxLength As Integer = 50
		Private _DisplayName As String

		Public Property DisplayName() As String
			Get
				Return _DisplayName
			End Get
			Set(ByVal value As String)
				_DisplayName = value
			End Set
		End Property

		Private _IndexThisExtension As Boolean
		Public Property IndexThisExtension() As Boolean
			Get
				Return _IndexThisExtension
			End Get
			Set(ByVal value As Boolean)
				_IndexThisExtension = value
			End Set
		End Property

		Private _ReadOnly As Boolean
		Public Property [ReadOnly]() As Boolean
			Get
				Return _ReadOnly
			End Get
			Set(ByVal value As Boolean)
				_ReadOnly = value
			End Set
		End Property

		Private _IndexImagesOfThisExtension As Boolean
		Public Property IndexImagesOfThisExtension() As Boolean
			Get
				Return _IndexImagesOfThisExtension
			End Get
			Set(ByVal value As Boolean)
				_IndexImagesOfThisExtension = value
			End Set
		End Property

		Private _DisableMerge As Boolean

		Public Property DisableMerge() As Boolean
			Get
				Return _DisableMerge
			End Get
			Set(ByVal value As Boolean)
				_DisableMerge = value
			End Set
		End Property

		Private _ExcludeFromMRU As Boolean
		Public Property ExcludeFromMRU() As Boolean
			Get
				Return _ExcludeFromMRU
			End Get
			Set(ByVal value As Boolean)
				_ExcludeFromMRU = value
			End Set
		End Property

		''' <summary>
		''' Stays at the default False when the XML read by ExtractDataFromXml has no
		''' openWithSupport attribute.
		''' </summary>
		Private _OpenWithSupport As Boolean
		Public Property OpenWithSupport() As Boolean
			Get
				Return _OpenWithSupport
			End Get
			Set(ByVal value As Boolean)
				_OpenWithSupport = value
			End Set
		End Property

		''' <summary>
		''' Like OpenWithSupport, this is only assigned from XML when its attribute exists, so older
		''' XML leaves it False.
		''' </summary>
		Private _EditWithSupport As Boolean
		Public Property EditWithSupport() As Boolean
			Get
				Return _EditWithSupport
			End Get
			Set(ByVal value As Boolean)
				_EditWithSupport = value
			End Set
		End Property


		''' <summary>
		''' Computed from Extension on every read; it is neither stored nor written to XML. The
		''' comparison lowercases first, so ".ONETOC2" also selects the separate-folder-and-zip
		''' mode. Every other extension, ".one" included, gets CreateNewVersionInSameFolder.
		''' </summary>
		Public ReadOnly Property WayToHandleVersionOnFileSystem As WayToHandleVersionOnFileSystemEnum
			Get
				If Extension.ToLower().Equals(".onetoc2") Then
					'New version is shortcuts and therefor sub-folder has been deleted, when user has pressed "Delete"
					Return WayToHandleVersionOnFileSystemEnum.CreateNewVersionInSeparateFolderAndZip
				Else
					Return WayToHandleVersionOnFileSystemEnum.CreateNewVersionInSameFolder
				End If
			End Get
		End Property

#End Region

#Region "XML"
		''' <summary>
		''' Parses an element that must itself carry this type's name, "DocumentExtension". Any
		''' other tag raises ArgumentException before an object is built. The provider is checked
		''' first, so a null provider is reported even when the tag is also wrong.
		''' </summary>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As DocumentExtension
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If currentElement.Name <> GetType(DocumentExtension).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentExtension).Name, currentElement.Name))
			End If

			Dim result As New DocumentExtension(provider)
			ExtractDataFromXml(currentElement, result)
			Return result
		End Function

		''' <summary>
		''' Looks only at the direct children of parentElement, in document order, and parses the
		''' first one whose Name equals name. Deeper descendants are not searched. Returns Nothing
		''' when there are no children or no match, so callers must handle a missing entry. It pairs
		''' with ToXml(parentElement, name), which writes such a child.
		''' </summary>
		Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As DocumentExtension
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			If parentElement.HasChildNodes Then
				For Each currentNode As XmlNode In parentElement.ChildNodes
					If currentNode.Name = name Then
						' TryCast skips a same-named node that isn't an element, and the loop
						' moves on to the next child.
						Dim currentElement = TryCast(currentNode, XmlElement)
						If currentElement IsNot Nothing Then
							Dim result As New DocumentExtension(provider)
							ExtractDataFromXml(currentElement, result)
							Return result
						End If
					End If
				Next
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Copies attributes into the matching properties. The first eight are read
		''' unconditionally. The two support flags are set only when their attribute is present;
		''' otherwise they keep the False a freshly constructed object starts with.
		''' </summary>
		Private Shared Sub ExtractDataFromXml(ByVal currentElement As XmlElement, ByRef documentExtension As DocumentExtension)
			documentExtension.DocumentExtensionId = SerializableObject.GetInteger(currentElement, "documentExtensionId")
			documentExtension.DisplayName = SerializableObject.GetString(currentElement, "displayName")
			documentExtension.Extension = SerializableObject.GetString(currentElement, "extension")
			documentExtension.IndexThisExtension = SerializableObject.GetBoolean(currentElement, "indexThisExtension")
			documentExtension.ReadOnly = SerializableObject.GetBoolean(currentElement, "readOnly")
			documentExtension.IndexImagesOfThisExtension = SerializableObject.GetBoolean(currentElement, "indexImagesOfThisExtension")
			documentExtension.DisableMerge = SerializableObject.GetBoolean(currentElement, "disableMerge")
			documentExtension.ExcludeFromMRU = SerializableObject.GetBoolean(currentElement, "excludeFromMRU")
			If (currentElement.HasAttribute("openWithSupport")) Then
				documentExtension.OpenWithSupport = SerializableObject.GetBoolean(currentElement, "openWithSupport")
			End If
			If (currentElement.HasAttribute("editWithSupport")) Then
				documentExtension.EditWithSupport = SerializableObject.GetBoolean(currentElement, "editWithSupport")
			End If
		End Sub

		''' <summary>
		''' Lets the base create the element for parentElement, then adds this type's ten
		''' attributes. The element is returned so callers can add more to it.
		''' </summary>
		Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
			Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
			AddDataToXml(currentElement)
			Return currentElement
		End Function

		''' <summary>
		''' Creates the element in the parent's owning document under the caller's name and fills
		''' its attributes before appending it. The parent therefore never holds a half-filled
		''' child. Unlike the override, this overload writes nothing from the base ToXml.
		''' </summary>
		Public Overloads Sub ToXml(ByVal parentElement As XmlElement, ByVal name As String)
			Dim currentElement As XmlElement = parentElement.OwnerDocument.CreateElement(name)
			AddDataToXml(currentElement)
			parentElement.AppendChild(currentElement)
		End Sub

		''' <summary>
		''' Writes every persisted property, both support flags included. XML produced here
		''' therefore always passes the HasAttribute checks in ExtractDataFromXml. Attribute names
		''' must stay identical to the ones read there, or a round trip silently drops that value.
		''' </summary>
		Private Sub AddDataToXml(ByRef currentElement As XmlElement)
			SetAttribute(currentElement, "documentExtensionId", DocumentExtensionId)
			SetAttribute(currentElement, "displayName", DisplayName)
			SetAttribute(currentElement, "extension", Extension)
			SetAttribute(currentElement, "indexThisExtension", IndexThisExtension)
			SetAttribute(currentElement, "readOnly", [ReadOnly])
			SetAttribute(currentElement, "indexImagesOfThisExtension", IndexImagesOfThisExtension)
			SetAttribute(currentElement, "disableMerge", DisableMerge)
			SetAttribute(currentElement, "excludeFromMRU", ExcludeFromMRU)
			SetAttribute(currentElement, "openWithSupport", OpenWithSupport)
			SetAttribute(currentElement, "editWithSupport", EditWithSupport)
		End Sub

#End Region

#Region "CRUD"
		''' <summary>
		''' Hands the whole object to the provider's store and returns its result. This method does
		''' not copy that result into DocumentExtensionId, so callers that need it must use the
		''' return value.
		''' </summary>
		Public Function Save() As Integer
			Return Provider.DocumentExtension.Save(Me)
		End Function

		''' <summary>
		''' Deletes by id without loading the object first. The provider check runs before the call,
		''' so a missing provider surfaces as ArgumentNullException rather than a null dereference.
		''' </summary>
		Public Shared Sub Delete(ByVal provider As Provider, ByVal documentExtensionId As Integer)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			provider.DocumentExtension.Delete(documentExtensionId)
		End Sub

		''' <summary>
		''' Uses the current DocumentExtensionId, so an object from Create that was never saved
		''' passes 0 to the store.
		''' </summary>
		Public Sub Delete()
			If Provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Provider.DocumentExtension.Delete(DocumentExtensionId)
		End Sub

		''' <summary>
		''' Pure pass-through to the store. The extension reaches it unchanged, without the
		''' lowercasing the classification helpers apply.
		''' </summary>
		Public Shared Function InUse(ByVal provider As Provider, ByVal extension As String) As Boolean
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.DocumentExtension.InUse(extension)
		End Function

		''' <summary>
		''' Forwards the id together with the extension so the store can judge the name relative to
		''' that record. What True means is decided by the provider.
		''' </summary>
		Public Shared Function CheckName(ByVal provider As Provider, ByVal documentExtensionId As Integer, ByVal extension As String) As Boolean
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.DocumentExtension.CheckName(documentExtensionId, extension)
		End Function

		''' <summary>
		''' Instance form of CheckName that uses this object's own id and Extension, so it reflects
		''' unsaved edits to Extension.
		''' </summary>
		Public Function CheckName() As Boolean
			If Provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return Provider.DocumentExtension.CheckName(DocumentExtensionId, Extension)
		End Function

		''' <summary>
		''' Returns the provider's list as is; no filtering or ordering happens here.
		''' </summary>
		Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentExtension)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.DocumentExtension.LoadAll()
		End Function

		''' <summary>
		''' Id 0 returns Nothing before the provider is checked, so LoadById(Nothing, 0) doesn't
		''' throw. A negative id such as -3 passes that first test. It then fails the provider check
		''' if the provider is missing, and otherwise raises ArgumentOutOfRangeException. Only ids
		''' of 1 or more reach the store.
		''' </summary>
		Public Shared Function LoadById(ByVal provider As Provider, ByVal documentExtensionId As Integer) As DocumentExtension
			If (documentExtensionId = 0) Then Return Nothing
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			If (documentExtensionId <= 0) Then
				Throw New ArgumentOutOfRangeException("documentExtensionId", documentExtensionId, "The parameter have a value above 0")
			End If
			Return provider.DocumentExtension.LoadById(documentExtensionId)
		End Function

		''' <summary>
		''' A null or empty extension returns Nothing before the provider check, mirroring the id 0
		''' case in LoadById. A whitespace-only string goes to the store unchanged.
		''' </summary>
		Public Shared Function LoadByExtension(ByVal provider As Provider, ByVal [extension] As String) As DocumentExtension
			If String.IsNullOrEmpty([extension]) Then Return Nothing
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Return provider.DocumentExtension.LoadByExtension([extension])
		End Function

		''' <summary>
		''' Shadows rather than overrides, so only calls made through a DocumentExtension-typed
		''' reference get this typed result. Calls through a base reference run the base Clone.
		''' </summary>
		Public Shadows Function Clone() As DocumentExtension
			Return CType(MyBase.Clone, DocumentExtension)
		End Function
#End Region

#Region "Methods"

		''' <summary>
		''' Maps an extension to a FileType: first eight group tests in fixed order, then a Select
		''' of single extensions. The first hit wins. Matching lowercases but doesn't trim, so "
		''' .doc" comes back Unknown. Example: ".DOCX" is lowercased, misses IsFileTypeWord (only
		''' .doc and .rtf) and every other group, and reaches the Select, which returns DocX.
		''' </summary>
		Public Shared Function GetFileType([extension] As String) As Enums.FileType
			' Null, empty and whitespace-only input all return Unknown here. This also keeps the
			' ToLower calls below from running on Nothing.
			If String.IsNullOrEmpty([extension]) OrElse String.IsNullOrEmpty([extension].Trim()) Then
				Return Enums.FileType.Unknown
			End If
			' Checked case by case, none of the eight groups tested here share an extension. Each
			' extension can satisfy at most one branch, so reordering them changes no result
			' unless the lists start to overlap.
			If DocumentExtension.IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsFileTypeWord) Then
				Return Enums.FileType.Word
			ElseIf DocumentExtension.IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsProject) Then
				Return Enums.FileType.Project
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsFileTypeImage) Then
				Return Enums.FileType.Image
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsMindManager) Then
				Return Enums.FileType.MindManager
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsFileTypeHtm) Then
				Return Enums.FileType.Html
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsVideo) Then
				Return Enums.FileType.Video
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsSound) Then
				Return Enums.FileType.Sound
			ElseIf IsExtensionInGroup([extension].ToLower, ExtensionGroup.IsMindMaple) Then
				Return Enums.FileType.MindMaple
			Else
				'---: These extension can only be found in the ONE Code api, no implementation
				Select Case [extension].ToLower
					Case ".xls"
						Return Enums.FileType.Excel
					Case ".ppt"
						Return Enums.FileType.PowerPoint
					Case ".msg"
						Return Enums.FileType.Msg
					Case ".vsd"
						Return Enums.FileType.Visio
					Case ".pdf"
						Return Enums.FileType.PDF
					Case ".xml"
						Return Enums.FileType.Xml
					Case ".txt"
						Return Enums.FileType.Txt
					Case ".docx", ".docm"
						Return Enums.FileType.DocX
					Case ".xlsx", ".xlsm", ".csv", ".dqy"
						Return Enums.FileType.XlsX
					Case ".pptx", ".pptm", ".pps"
						Return Enums.FileType.PptX
					Case ".zip"
						Return Enums.FileType.Archive
					Case ".indd"
						Return Enums.FileType.AdobeInDesignDocument
					Case ".psd", ".pdd"
						Return Enums.FileType.Photoshop
					Case ".dwg"
						Return Enums.FileType.AutoCad
					Case ".vcf"
						Return Enums.FileType.VCard
					Case ".wpd"
						Return Enums.FileType.WordPerfect
					Case ".gartania"
						Return Enums.FileType.Native
					Case ".nvl"
						Return Enums.FileType.NVSupportParticipantFile
					' Both OneNote extensions share one FileType here, while GetExtensionImage
					' gives ".onetoc2" its own OneNoteToc category.
					Case ".one", ".onetoc2"
						Return Enums.FileType.OneNote
					Case ".trdx", ".trdp"
						Return Enums.FileType.TelericReporting
					Case Else
						Return Enums.FileType.Unknown
				End Select
			End If
		End Function

		''' <summary>
		''' True for the six IsWord extensions and for anything GetFileType maps to PDF or Txt;
		''' everything else, empty input included, is False. Example: ".rtf" is not in IsWord, and
		''' GetFileType makes it Word rather than PDF or Txt, so it returns False. ".DOTX" returns
		''' True through the case-insensitive group test.
		''' </summary>
		Public Shared Function IsExtensionSupportOSHandler([extension] As String) As Boolean
			If String.IsNullOrEmpty([extension]) Then
				Return False
			End If
			' The IsWord group covers templates and the .docx family, which GetFileType alone
			' would map to DocX or Unknown and so would not pass the PDF/Txt test below.
			If DocumentExtension.IsExtensionInGroup([extension], ExtensionGroup.IsWord) Then
				Return True
			End If

			Dim fileType = GetFileType([extension])
			If fileType = Enums.FileType.PDF OrElse fileType = Enums.FileType.Txt Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Returns Nothing until DisplayName has been set, for example on an instance straight from
		''' the constructor.
		''' </summary>
		Public Overrides Function ToString() As String
			Return DisplayName
		End Function

		''' <summary>
		''' Overridden with an empty body, so reloading a DocumentExtension keeps whatever values it
		''' currently holds.
		''' </summary>
		Public Overrides Sub Reload()
		End Sub

#End Region

#Region "Shared Constuctors"
		''' <summary>
		''' Builds an unsaved instance with only DisplayName and Extension filled. The id stays 0
		''' and every flag stays False until the caller sets them and calls Save.
		''' </summary>
		Public Shared Function Create(provider As Provider, displayName As String, [extension] As String) As DocumentExtension
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			Dim result = New DocumentExtension(provider) With {
					.DisplayName = displayName,
					.Extension = [extension]
			}

			Return result
		End Function
#End Region

#Region "Post image"

		''' <summary>
		''' Chooses an icon category by comparing the lowercased extension against literal strings
		''' in order; the first match returns. Null or empty input gives Unknown, and any other
		''' unmatched value gives ExtensionsWithImageFromPseudoFile. Unknown therefore only ever
		''' comes from empty input.
		''' </summary>
		Public Shared Function GetExtensionImage(ByVal extension As String) As ExtensionImage
			If String.IsNullOrEmpty([extension]) Then
				Return ExtensionImage.Unknown
			Else

				If [extension].ToLower = ".doc" OrElse
							[extension].ToLower = ".rtf" Then
					Return ExtensionImage.DocumentWord
				ElseIf [extension].ToLower = ".dot" OrElse
							[extension].ToLower = ".dotx" Then
					Return ExtensionImage.WordDotx
				ElseIf [extension].ToLower = ".dotm" Then
					Return ExtensionImage.WordDotm

				ElseIf [extension].ToLower = ".txt" Then
					Return ExtensionImage.Document

				ElseIf [extension].ToLower = ".pdf" Then
					Return ExtensionImage.DocumentPdf

				ElseIf [extension].ToLower = ".xls" Then
					Return ExtensionImage.DocumentExcel

				ElseIf [extension].ToLower = ".ppt" Then
					Return ExtensionImage.DocumentPowerPoint
				ElseIf [extension].ToLower = ".zip" Then
					Return ExtensionImage.DocumentZip

				ElseIf [extension].ToLower = ".vsd" OrElse '.vsd = Visio 07
							 [extension].ToLower = ".vdx" OrElse
							 [extension].ToLower = ".vss" OrElse
							 [extension].ToLower = ".vsx" OrElse
							 [extension].ToLower = ".vsdm" Then
					Return ExtensionImage.DocumentVisio

				ElseIf [extension].ToLower = ".xml" OrElse
							 [extension].ToLower = ".xsn" Then
					Return ExtensionImage.DocumentInfoPath
				ElseIf [extension].ToLower = ".msg" Then
					Return ExtensionImage.Mail
				ElseIf [extension].ToLower = ".ics" Then
					Return ExtensionImage.OutlookAppointment
				ElseIf [extension].ToLower = ".chm" Then
					Return ExtensionImage.Help

				ElseIf [extension].ToLower = ".bmp" OrElse
							 [extension].ToLower = ".jpg" OrElse
							 [extension].ToLower = ".png" OrElse
							 [extension].ToLower = ".tiff" OrElse
							 [extension].ToLower = ".gif" OrElse
							 [extension].ToLower = ".tif" OrElse
							 [extension].ToLower = ".jpeg" Then
					' These seven extensions are exactly the IsFileTypeImage list, so
					' GetFileType's Image and this Photo category agree. Adding an image type
					' means changing both places.
					Return ExtensionImage.Photo
				ElseIf [extension].ToLower = ".docx" Then
					Return ExtensionImage.DocumentWord2007
				ElseIf [extension].ToLower = ".docm" Then
					Return ExtensionImage.DocumentWordM2007
				ElseIf [extension].ToLower = ".xlsx" Then
					Return ExtensionImage.DocumentExcel2007
				ElseIf [extension].ToLower = ".xlsm" Then
					Return ExtensionImage.DocumentExcelM2007
				ElseIf [extension].ToLower = ".pptx" Then
					Return ExtensionImage.DocumentPowerPoint2007
				ElseIf [extension].ToLower = ".pptm" Then
					Return ExtensionImage.DocumentPowerPointM2007

				ElseIf [extension].ToLower = ".eml" OrElse
							 [extension].ToLower = ".emlx" Then
					Return ExtensionImage.DocumentOutlook2007

				ElseIf [extension].ToLower = ".vsdx" Then
					Return ExtensionImage.DocumentVisio2007

				ElseIf [extension].ToLower = ".dno" Then
					Return ExtensionImage.GartaNia

				ElseIf [extension].ToLower = ".mmap" OrElse
							 [extension].ToLower = ".xmmap" OrElse
							 [extension].ToLower = ".mmp" OrElse
							  [extension].ToLower = ".mmat" OrElse
							 [extension].ToLower = ".xmmat" OrElse
							 [extension].ToLower = ".mmpt" OrElse
							 [extension].ToLower = ".mmmp" OrElse
							 [extension].ToLower = ".xmmmp" OrElse
							 [extension].ToLower = ".mmas" OrElse
							 [extension].ToLower = ".xmmas" Then
					Return ExtensionImage.MindManager


				ElseIf [extension].ToLower = ".csv" Then
					Return ExtensionImage.DocumentExcelCVS


				ElseIf [extension].ToLower = ".mpd" Then
					Return ExtensionImage.MSProjectMPD
				ElseIf [extension].ToLower = ".mpp" Then
					Return ExtensionImage.MSProjectMPP
				ElseIf [extension].ToLower = ".mpt" Then
					Return ExtensionImage.MSProjectMPT
				ElseIf [extension].ToLower = ".mpx" Then
					Return ExtensionImage.MSProjectMPX


				ElseIf [extension].ToLower = ".xps" Then

					Return ExtensionImage.XPS

				ElseIf [extension].ToLower = ".htm" Then
					Return ExtensionImage.Htm

				ElseIf [extension].ToLower = ".html" Then
					Return ExtensionImage.Html
				ElseIf [extension].ToLower = ".indd" Then
					Return ExtensionImage.AdobeInDesignDocument
				ElseIf [extension].ToLower = ".psd" OrElse
						[extension].ToLower = ".pdd" Then
					Return ExtensionImage.Photoshop
				ElseIf [extension].ToLower = ".dwg" Then
					Return ExtensionImage.AutoCad
				ElseIf [extension].ToLower = ".vcf" Then
					Return ExtensionImage.VCard

				ElseIf [extension].ToLower = ".3g2" OrElse
					[extension].ToLower = ".3gp" OrElse
					[extension].ToLower = ".asf" OrElse
					[extension].ToLower = ".asx" OrElse
					[extension].ToLower = ".avi" OrElse
					[extension].ToLower = ".flv" OrElse
					[extension].ToLower = ".mov" OrElse
					[extension].ToLower = ".mp4" OrElse
					[extension].ToLower = ".mpg" OrElse
					[extension].ToLower = ".rm" OrElse
					[extension].ToLower = ".swf" OrElse
					[extension].ToLower = ".vob" OrElse
					[extension].ToLower = ".wmv" Then

					' These thirteen extensions are exactly the IsVideo list, so GetFileType's
					' Video and this category stay aligned only if both are edited together.
					Return ExtensionImage.Video

				ElseIf [extension].ToLower = ".wpd" Then
					Return ExtensionImage.WordPerfect


				ElseIf [extension].ToLower = ".dqy" Then

					Return ExtensionImage.ExcelODBCQuery

				ElseIf [extension].ToLower = ".pps" Then
					Return ExtensionImage.PowerPointView

				ElseIf [extension].ToLower = ".gartania" Then
					Return ExtensionImage.NativeDocument

				ElseIf [extension].ToLower = ".nvl" Then
					Return ExtensionImage.NVSupportParticipantFile

				ElseIf [extension].ToLower = ".one" Then
					Return ExtensionImage.OneNote

				ElseIf [extension].ToLower = ".odt" Then
					Return ExtensionImage.Odt

				ElseIf [extension].ToLower = ".ods" Then
					Return ExtensionImage.Ods

				ElseIf [extension].ToLower = ".odp" Then
					Return ExtensionImage.Odp

				ElseIf [extension].ToLower = ".fbr" Then
					Return ExtensionImage.Fbr

				ElseIf [extension].ToLower = ".rp" Then
					Return ExtensionImage.Axure_Rp
				ElseIf [extension].ToLower = ".mp3" OrElse
						[extension].ToLower = ".m4a" Then
					Return ExtensionImage.Document_Sound
				ElseIf [extension].ToLower = ".emm" OrElse
						[extension].ToLower = ".emmt" Then
					Return ExtensionImage.MindMaple

				ElseIf [extension].ToLower = ".trdx" OrElse
						[extension].ToLower = ".trdp" Then
					Return ExtensionImage.TelericReporting

				ElseIf [extension].ToLower = ".mvdx" Then
					Return ExtensionImage.MindView

				ElseIf [extension].ToLower = ".onetoc2" Then
					Return ExtensionImage.OneNoteToc

				Else
					' Every non-empty extension not listed above lands here. Example: ".xlsb" or
					' ".xltx" yields ExtensionsWithImageFromPseudoFile, which GetImage turns into
					' Technology_16x16 regardless of its flags.
					Return ExtensionImage.ExtensionsWithImageFromPseudoFile
				End If
			End If
		End Function

		''' <summary>
		''' Combines GetExtensionImage's category with three flags. isShortcut picks one of two
		''' Select blocks, lockedAndForMobileApi picks the locked variant in most cases, and
		''' hasAttachment matters only for unlocked mail shortcuts. Example: ".msg" with isShortcut
		''' True, locked False and hasAttachment True gives Mail_envelope_attachment_16x16_shortcut.
		''' The same call with hasAttachment False gives Document_mail_16x16_shortcut.
		''' </summary>
		Public Shared Function GetImage([extension] As String, isShortcut As Boolean, lockedAndForMobileApi As Boolean, hasAttachment As Boolean) As Enums.Images
			Dim extensionImage = GetExtensionImage([extension])
			' isShortcut is cleared for extensions in NotExistsImagesWithShortcuts so they take
			' the plain image. The shared constructor builds that list empty, so this check
			' currently clears nothing.
			If isShortcut Then
				If DocumentExtension.IsExtensionInGroup([extension].ToLower, ExtensionGroup.NotExistsImagesWithShortcuts) Then
					isShortcut = False
				End If
			End If
			If isShortcut Then
				' In this block, NVSupportParticipantFile, Fbr, Axure_Rp, Document_Sound and
				' ExtensionsWithImageFromPseudoFile return one image whatever
				' lockedAndForMobileApi is. OneNoteToc has no case here, so ".onetoc2" shortcuts
				' fall to Case Else.
				Select Case extensionImage
						'Shortcut
					Case ExtensionImage.DocumentWord
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_16x16_shortcut
						Else
							Return Enums.Images.Document_word_16x16_shortcut
						End If
					Case ExtensionImage.Document
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_16x16_shortcut
						Else
							Return Enums.Images.Document_16x16_shortcut
						End If
					Case ExtensionImage.DocumentPdf
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_pdf_16x16_shortcut
						Else
							Return Enums.Images.Document_pdf_16x16_shortcut
						End If
					Case ExtensionImage.DocumentExcel
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_16x16_shortcut
						Else
							Return Enums.Images.Document_excel_16x16_shortcut
						End If
					Case ExtensionImage.DocumentPowerPoint
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_16x16_shortcut
						Else
							Return Enums.Images.Document_powerpoint_16x16_shortcut
						End If
					Case ExtensionImage.DocumentZip
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_zip_16x16_shortcut
						Else
							Return Enums.Images.Document_zip_16x16_shortcut
						End If
					Case ExtensionImage.DocumentVisio
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_visio_16x16_shortcut
						Else
							Return Enums.Images.Document_visio_16x16_shortcut
						End If
					Case ExtensionImage.DocumentInfoPath
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_microsoft_info_path_16x16_shortcut
						Else
							Return Enums.Images.Document_microsoft_info_path_16x16_shortcut
						End If
					' Appointments share the mail images. For unlocked shortcuts, hasAttachment
					' chooses between the envelope-with-attachment image and the plain mail image;
					' the locked variant ignores it.
					Case ExtensionImage.Mail, ExtensionImage.OutlookAppointment
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mail_envelope_16x16_shortcut
						Else
							If (hasAttachment) Then
								Return Enums.Images.Mail_envelope_attachment_16x16_shortcut
							Else
								Return Enums.Images.Document_mail_16x16_shortcut
							End If
						End If
					Case ExtensionImage.Help
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_info_16x16_shortcut
						Else
							Return Enums.Images.Document_information_16x16_shortcut
						End If
					Case ExtensionImage.Photo
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_photo_picture_16x16_shortcut
						Else
							Return Enums.Images.Photo_picture_16x16_Shortcut
						End If
					Case ExtensionImage.DocumentWord2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_word_2007_16x16_shortcut

						End If
					Case ExtensionImage.DocumentExcel2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_excel_2007_16x16_Shortcut

						End If
					Case ExtensionImage.DocumentExcelM2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_macro_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_excel_macro_2007_16x16_shortcut

						End If


					Case ExtensionImage.DocumentExcelCVS
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_csv_16x16_shortcut
						Else
							Return Enums.Images.Document_excel_csv_16x16_Shortcut

						End If
					Case ExtensionImage.DocumentPowerPoint2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_powerpoint_2007_16x16_shortcut

						End If
					Case ExtensionImage.DocumentOutlook2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_outlook_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_outlook_2007_16x16_shortcut

						End If
					Case ExtensionImage.DocumentVisio2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_visio_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_visio_2007_16x16_shortcut

						End If
					Case ExtensionImage.GartaNia
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_documents3_16x16_shortcut
						Else
							Return Enums.Images.Documents3_16x16_shortcut
						End If
					Case ExtensionImage.AdobeInDesignDocument
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_indesign_16x16_shortcut
						Else
							Return Enums.Images.Document_indesign_16x16_shortcut
						End If
					Case ExtensionImage.ExcelODBCQuery
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_query_excel_16x16_shortcut
						Else
							Return Enums.Images.Query_excel_16x16_shortcut
						End If
					Case ExtensionImage.PowerPointView
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_ppview_16x16_shortcut
						Else
							Return Enums.Images.Ppview_16x16_shortcut
						End If

					Case ExtensionImage.Htm
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_earth_16x16_shortcut
						Else
							Return Enums.Images.Document_earth_16x16_shortcut
						End If
					Case ExtensionImage.Html
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_earth2_16x16_shortcut
						Else
							Return Enums.Images.Document_earth2_16x16_shortcut
						End If
					Case ExtensionImage.Photoshop
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_photo_photoshop_16x16_shortcut
						Else
							Return Enums.Images.Photo_photoshop_16x16_shortcut
						End If
					Case ExtensionImage.AutoCad
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_autocad_16x16_shortcut
						Else
							Return Enums.Images.Document_autocad_16x16_shortcut
						End If
					Case ExtensionImage.VCard
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mail_vcard_16x16_shortcut
						Else
							Return Enums.Images.Mail_vcard_16x16_shortcut
						End If
					Case ExtensionImage.Video
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_video_16x16_shortcut
						Else
							Return Enums.Images.Video_16x16_shortcut
						End If
					Case ExtensionImage.WordDotx
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_template_16x16_shortcut
						Else
							Return Enums.Images.Document_template_16x16_shortcut
						End If
					Case ExtensionImage.WordDotm
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_template_macro_16x16_shortcut
						Else
							Return Enums.Images.Document_template_macro_16x16_shortcut

						End If
					Case ExtensionImage.DocumentWordM2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_macro_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_word_macro_2007_16x16_shortcut
						End If
					Case ExtensionImage.WordPerfect
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_perfect_16x16_shortcut
						Else
							Return Enums.Images.Document_word_perfect_16x16_shortcut
						End If

					Case ExtensionImage.MSProjectMPD
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_project_mpd_16x16_shortcut
						End If
					Case ExtensionImage.MSProjectMPP
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_16x16_shortcut
						Else
							Return Enums.Images.Document_project_16x16_shortcut
						End If
					Case ExtensionImage.MSProjectMPT
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_template_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_project_template_2007_16x16_shortcut
						End If

					Case ExtensionImage.MSProjectMPX
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_xml_16x16_shortcut
						Else
							Return Enums.Images.Document_project_xml_16x16_shortcut
						End If


					Case ExtensionImage.XPS
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_XPS_16x16_Shortcut
						Else
							Return Enums.Images.XPS_16x16_Shortcut
						End If

					Case ExtensionImage.DocumentPowerPointM2007
						If (lockedAndForMobileApi) Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_macro_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_powerpoint_macro_2007_16x16_shortcut
						End If

					Case ExtensionImage.NVSupportParticipantFile
						Return Enums.Images.NVL_document_16x16_shortcut
					Case ExtensionImage.OneNote
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_OneNote_16x16_shortcut
						Else
							Return Enums.Images.OneNote_16x16_shortcut
						End If
					Case ExtensionImage.MindManager
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_connected_16x16_shortcut
						Else
							Return Enums.Images.Document_connected_16x16_shortcut
						End If
					Case ExtensionImage.Odt
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_openoffice_16x16_shortcut
						Else
							Return Enums.Images.Document_openoffice_16x16_shortcut
						End If
					Case ExtensionImage.Ods
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_spreadsheet_16x16_shortcut
						Else
							Return Enums.Images.Document_spreadsheet_16x16_shortcut
						End If
					Case ExtensionImage.Odp
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_presentation_16x16_shortcut
						Else
							Return Enums.Images.Document_presentation_16x16_shortcut
						End If
					Case ExtensionImage.Fbr
						Return Enums.Images.Document_fast_report_16x16_shortcut
					Case ExtensionImage.NativeDocument
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_gartania_16x16_shortcut
						Else
							Return Enums.Images.Document_gartania_16x16_shortcut
						End If
					Case ExtensionImage.Axure_Rp
						Return Enums.Images.Document_Axure_16x16_shortcut
					Case ExtensionImage.Document_Sound
						Return Enums.Images.Document_music_16x16_shortcut
					Case ExtensionImage.TelericReporting
						If (lockedAndForMobileApi) Then
							Return Enums.Images.Locked_and_for_mobile_stimulsoft_16x16_shortcut
						Else
							Return Enums.Images.Stimulsoft_16x16_shortcut
						End If
					Case ExtensionImage.MindMaple
						If (lockedAndForMobileApi) Then
							Return Enums.Images.Locked_and_for_mobile_mind_maple_16x16_shortcut
						Else
							Return Enums.Images.mind_maple_16x16_shortcut
						End If
					Case ExtensionImage.MindView
						If (lockedAndForMobileApi) Then
							Return Enums.Images.Locked_and_for_mobile_mind_view_16x16_shortcut
						Else
							Return Enums.Images.mind_view_16x16_shortcut
						End If
					' Unmapped extensions get a fixed Technology image, the same one the
					' non-shortcut block returns, with no shortcut or locked variant.
					Case ExtensionImage.ExtensionsWithImageFromPseudoFile
						Return Enums.Images.Technology_16x16
					' Reached by an empty extension, which maps to Unknown, and by OneNoteToc,
					' which has no case of its own in this block.
					Case Else
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_unknown_16x16_shortcut
						Else
							Return Enums.Images.Document_unknown_16x16_shortcut
						End If
				End Select
			Else
				' Every ExtensionImage member except Unknown has its own case in this block, so
				' only an empty extension reaches Case Else.
				Select Case extensionImage
					Case ExtensionImage.DocumentWord
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_16x16
						Else
							Return Enums.Images.Document_word_16x16
						End If
					Case ExtensionImage.Document
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_16x16
						Else
							Return Enums.Images.Document_16x16
						End If
					Case ExtensionImage.DocumentPdf
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_pdf_16x16
						Else
							Return Enums.Images.Document_pdf_16x16
						End If
					Case ExtensionImage.DocumentExcel
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_16x16
						Else
							Return Enums.Images.Document_excel_16x16
						End If
					Case ExtensionImage.DocumentPowerPoint
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_2007_16x16_shortcut
						Else
							Return Enums.Images.Document_powerpoint_16x16
						End If
					Case ExtensionImage.DocumentZip
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_zip_16x16
						Else
							Return Enums.Images.Document_zip_16x16
						End If
					Case ExtensionImage.DocumentVisio
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_visio_16x16
						Else
							Return Enums.Images.Document_visio_16x16
						End If
					Case ExtensionImage.DocumentInfoPath
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_info_path_16x16
						Else
							Return Enums.Images.Document_info_path_16x16
						End If
					' hasAttachment has no effect in this block; mail and appointments get the
					' same image either way.
					Case ExtensionImage.Mail, ExtensionImage.OutlookAppointment
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mail_16x16
						Else
							Return Enums.Images.Mail_16x16
						End If
					Case ExtensionImage.Help
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_help_16x16
						Else
							Return Enums.Images.Help_16x16
						End If
					Case ExtensionImage.Photo
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_photo_16x16
						Else
							Return Enums.Images.Photo_16x16
						End If
					Case ExtensionImage.DocumentWord2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_2007_16x16
						Else
							Return Enums.Images.Document_word_2007_16x16
						End If
					Case ExtensionImage.DocumentExcel2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_2007_16x16
						Else
							Return Enums.Images.Document_excel_2007_16x16
						End If
					Case ExtensionImage.DocumentExcelM2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_macro_2007_16x16
						Else
							Return Enums.Images.Document_excel_macro_2007_16x16
						End If
					Case ExtensionImage.DocumentExcelCVS
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_excel_csv_16x16
						Else
							Return Enums.Images.Document_excel_csv_16x16
						End If
					Case ExtensionImage.DocumentPowerPoint2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_2007_16x16
						Else
							Return Enums.Images.Document_powerpoint_2007_16x16
						End If
					Case ExtensionImage.DocumentOutlook2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_outlook_2007_16x16
						Else
							Return Enums.Images.Document_outlook_2007_16x16
						End If
					Case ExtensionImage.DocumentVisio2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_visio_2007_16x16
						Else
							Return Enums.Images.Document_visio_2007_16x16
						End If
					' GartaNia, VCard, NVSupportParticipantFile and
					' ExtensionsWithImageFromPseudoFile ignore lockedAndForMobileApi in the
					' non-shortcut branch.
					Case ExtensionImage.GartaNia
						Return Enums.Images.GartaNia_16x16
					Case ExtensionImage.MindManager
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mind_manager_16x16
						Else
							Return Enums.Images.Mind_manager_16x16
						End If
					Case ExtensionImage.AdobeInDesignDocument
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_indesign_16x16
						Else
							Return Enums.Images.Document_indesign_16x16
						End If
					Case ExtensionImage.Photoshop
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_photo_photoshop_16x16
						Else
							Return Enums.Images.Photo_photoshop_16x16
						End If
					Case ExtensionImage.AutoCad
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_autocad_16x16
						Else
							Return Enums.Images.Document_autocad_16x16
						End If
					Case ExtensionImage.VCard
						Return Enums.Images.Mail_vcard_16x16
					Case ExtensionImage.Video
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_video_16x16
						Else
							Return Enums.Images.Video_16x16
						End If
					Case ExtensionImage.WordDotx
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_template_16x16
						Else
							Return Enums.Images.Document_template_16x16
						End If
					Case ExtensionImage.WordDotm
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_template_macro_16x16
						Else
							Return Enums.Images.Document_template_macro_16x16
						End If
					Case ExtensionImage.MSProjectMPD
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_2007_16x16
						Else
							Return Enums.Images.Document_project_mpd_16x16
						End If

					Case ExtensionImage.MSProjectMPP
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_16x16
						Else
							Return Enums.Images.Document_project_16x16
						End If
					Case ExtensionImage.MSProjectMPT
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_template_2007_16x16
						Else
							Return Enums.Images.Document_project_template_2007_16x16
						End If
					Case ExtensionImage.MSProjectMPX
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_project_xml_16x16
						Else
							Return Enums.Images.Document_project_xml_16x16
						End If


					Case ExtensionImage.XPS
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_XPS_16x16
						Else
							Return Enums.Images.XPS_16x16
						End If
					Case ExtensionImage.Htm
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_earth_16x16
						Else
							Return Enums.Images.Document_earth_16x16
						End If
					Case ExtensionImage.Html
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_earth2_16x16
						Else
							Return Enums.Images.Document_earth2_16x16
						End If
					Case ExtensionImage.DocumentWordM2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_word_macro_2007_16x16
						Else
							Return Enums.Images.Document_word_macro_2007_16x16
						End If
					Case ExtensionImage.DocumentPowerPointM2007
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_powerpoint_macro_2007_16x16
						Else
							Return Enums.Images.Document_powerpoint_macro_2007_16x16
						End If
					Case ExtensionImage.WordPerfect
						If (lockedAndForMobileApi) Then
							Return Enums.Images.Locked_and_for_mobile_document_word_perfect_16x16
						Else
							Return Enums.Images.Document_word_perfect_16x16
						End If
					Case ExtensionImage.ExcelODBCQuery
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_query_excel_16x16
						Else
							Return Enums.Images.Query_excel_16x16
						End If
					Case ExtensionImage.PowerPointView
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_ppview_16x16
						Else
							Return Enums.Images.PPView_16x16

						End If
					Case ExtensionImage.NativeDocument
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_gartania_16x16
						Else
							Return Enums.Images.Document_gartania_16x16
						End If
					Case ExtensionImage.NVSupportParticipantFile
						Return Enums.Images.NVL_document_16x16
					Case ExtensionImage.OneNote
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_OneNote_16x16
						Else
							Return Enums.Images.OneNote_16x16
						End If
					' OneNoteToc differs from OneNote only in its unlocked image; when locked,
					' both return Locked_and_for_mobile_OneNote_16x16.
					Case ExtensionImage.OneNoteToc
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_OneNote_16x16
						Else
							Return Enums.Images.Document_OneNote_16x16
						End If
					Case ExtensionImage.Odt
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_openoffice_16x16
						Else
							Return Enums.Images.Document_openoffice_16x16
						End If
					Case ExtensionImage.Ods
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_spreadsheet_16x16
						Else
							Return Enums.Images.Document_spreadsheet_16x16
						End If
					Case ExtensionImage.Odp
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_presentation_16x16
						Else
							Return Enums.Images.Document_presentation_16x16
						End If
					Case ExtensionImage.Fbr
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_Fast_Report_16x16
						Else
							Return Enums.Images.Document_fast_report_16x16
						End If
					Case ExtensionImage.Axure_Rp
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_axure_16x16
						Else
							Return Enums.Images.Document_Axure_16x16
						End If
					Case ExtensionImage.Document_Sound
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_music_16x16
						Else
							Return Enums.Images.Document_music_16x16
						End If
					Case ExtensionImage.TelericReporting
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_stimulsoft_16x16
						Else
							Return Enums.Images.Stimulsoft_16x16
						End If
					Case ExtensionImage.MindMaple
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mind_maple_16x16
						Else
							Return Enums.Images.mind_maple_16x16
						End If
					Case ExtensionImage.MindView
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_mind_view_16x16
						Else
							Return Enums.Images.mind_view_16x16
						End If
					Case ExtensionImage.ExtensionsWithImageFromPseudoFile
						Return Enums.Images.Technology_16x16
					' Only Unknown, meaning a null or empty extension, arrives here.
					Case Else
						If lockedAndForMobileApi Then
							Return Enums.Images.Locked_and_for_mobile_document_unknown_16x16
						Else
							Return Enums.Images.Document_unknown_16x16
						End If
				End Select
			End If
		End Function

#End Region

#Region "Extensions Type"

		''' <summary>
		''' Keys for the extension lists in ExtensionsGroupDict, numbered implicitly from Unknown =
		''' 0, so OpenXML is 22 and BasicEditableTypes 23. Unknown, IsSupportMerge,
		''' IsMergeFormatPowerPoint and IsFileTypeXlsX get no list in the shared constructor, so
		''' IsExtensionInGroup returns Nothing for them.
		''' </summary>
		Public Enum ExtensionGroup
			Unknown
			IsWord
			IsExcel
			IsPowerPoint

			IsVisio
			IsMindManager
			IsProject
			IsOffice
			IsSupportMerge
			IsMergeFormatWord
			IsMergeFormatExcel
			IsMergeFormatPowerPoint
			IsFileTypeImage
			IsFileTypeWord
			IsFileTypeXlsX
			IsOfficeDocumentProcess
			NotExistsImagesWithShortcuts
			IsFileTypeHtm
			IsVideo
			IsSound
			IsMindMaple
			IsOneNote
			' Further groups that the Office add-in (014) asks about: the Office Open XML formats and
			' the older editable Office formats.
			OpenXML
			BasicEditableTypes
		    ' Further members that callers use, numbered after the last value in order of first use.
		    OfficeOpenXml = OpenXML
		    ''' <summary>
		    ''' OfficeOpenXml takes OpenXML's value 22, so both names look up the same list.
		    ''' Excel2007 and Powerpoint2007 are set explicitly to 25 and 26, leaving 24 unused.
		    ''' Neither has a list, so IsExtensionInGroup returns Nothing for both.
		    ''' </summary>
		    Excel2007 = 25
		    Powerpoint2007 = 26
		End Enum

		''' <summary>
		''' Filled once by the shared constructor and only read by this class afterwards. Every list
		''' holds lowercase extensions with a leading dot, which IsExtensionInGroup relies on after
		''' lowercasing its input.
		''' </summary>
		Private Shared _ExtensionsGroupDict As New Dictionary(Of ExtensionGroup, List(Of String))

		''' <summary>
		''' Runs once, before the first use of any shared member, so the lookups in GetFileType and
		''' GetImage always see filled lists. The IsOffice list is assembled from lists added above
		''' it, so those Adds must stay earlier. Moving one below would make the dictionary index
		''' throw KeyNotFoundException.
		''' </summary>
		Shared Sub New()
			_ExtensionsGroupDict.Add(ExtensionGroup.IsWord, New List(Of String)({".doc", ".docx", ".docm", ".dot", ".dotx", ".dotm"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsExcel, New List(Of String)({".xls", ".xlsx", ".xlsm", ".xltx", ".csv", ".dqy", ".xlsb"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsPowerPoint, New List(Of String)({".ppt", ".pptm", ".pptx", ".pps"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsVisio, New List(Of String)({".vsd", ".vsdx", ".vsdm"}))
			' ".mmap" and ".xmmap" appear twice. Contains is unaffected, but IsOffice copies this
			' list and so holds them twice as well.
			_ExtensionsGroupDict.Add(ExtensionGroup.IsMindManager, New List(Of String)({".mmap", ".xmmap", ".mmap", ".xmmap", ".mmp", ".mmat", ".xmmat", ".mmpt", ".mmmp", ".xmmmp", ".mmas", ".xmmas"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsProject, New List(Of String)({".mpp", ".mpx", ".mpd", ".mpt"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsOneNote, New List(Of String)({".onetoc2"}))
			' "IsOffice" skal ikke indeholde indd, psd og pdd, XPS, xsn og kun erstattes på dokumenttypenr 216, da vi ellers ikke åbner dem som aktiv kopi Report, Da dette bliver kig på til
			' at videresend til OS eller emails i OD.

			Dim officeDocumentList = New List(Of String)()
			' AddRange copies the entries as they are now, so IsOffice is a snapshot; a later
			' change to IsWord through ExtensionsGroupDict doesn't reach it. In total it gets 6 +
			' 7 + 4 + 12 + 3 = 32 entries, duplicates included, and no Project extensions.
			officeDocumentList.AddRange(_ExtensionsGroupDict(ExtensionGroup.IsWord))
			officeDocumentList.AddRange(_ExtensionsGroupDict(ExtensionGroup.IsExcel))
			officeDocumentList.AddRange(_ExtensionsGroupDict(ExtensionGroup.IsPowerPoint))
			officeDocumentList.AddRange(_ExtensionsGroupDict(ExtensionGroup.IsMindManager))
			officeDocumentList.AddRange(_ExtensionsGroupDict(ExtensionGroup.IsVisio))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsOffice, officeDocumentList)


			_ExtensionsGroupDict.Add(ExtensionGroup.IsMergeFormatWord, New List(Of String)({".doc", ".docx", ".docm"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsMergeFormatExcel, New List(Of String)({".xls", ".xlsx", ".xlsm"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsFileTypeImage, New List(Of String)({".bmp", ".jpg", ".png", ".tiff", ".gif", ".tif", ".jpeg"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsFileTypeWord, New List(Of String)({".doc", ".rtf"}))
			' Written out by hand rather than built from other lists. It holds the 30 distinct
			' IsOffice extensions plus .xsn and .rtf, 32 in all.
			_ExtensionsGroupDict.Add(ExtensionGroup.IsOfficeDocumentProcess, New List(Of String)({".pptx", ".pptm", ".xlsx", ".csv", ".xlsm", ".xltx", ".xls", ".dqy", ".xlsb", ".ppt", ".pps", ".vsd", ".vsdx", ".vsdm", ".xsn", ".doc", ".docx", ".docm", ".dot", ".dotx", ".dotm", ".mmap", ".xmmap", ".mmp", ".mmat", ".xmmat", ".mmpt", ".mmmp", ".xmmmp", ".mmas", ".xmmas", ".rtf"}))

			'Use default image for these extensions
			_ExtensionsGroupDict.Add(ExtensionGroup.NotExistsImagesWithShortcuts, New List(Of String))

			_ExtensionsGroupDict.Add(ExtensionGroup.IsFileTypeHtm, New List(Of String)({".htm", ".html"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsVideo, New List(Of String)({".3g2", ".3gp", ".asf", ".asx", ".avi", ".flv", ".mov", ".mp4", ".mpg", ".rm", ".swf", ".vob", ".wmv"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsSound, New List(Of String)({".mp3", ".m4a"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.IsMindMaple, New List(Of String)({".emm", ".emmt"}))
			' Separate from IsExtensionOfficeForCheckinInOneDrive, whose own case list also has
			' .xltm, .potx, .potm, .vsdx and .vsdm. A change to one is not reflected in the other.
			_ExtensionsGroupDict.Add(ExtensionGroup.OpenXML, New List(Of String)({".docx", ".docm", ".dotx", ".dotm", ".xlsx", ".xlsm", ".xltx", ".pptx", ".pptm"}))
			_ExtensionsGroupDict.Add(ExtensionGroup.BasicEditableTypes, New List(Of String)({".doc", ".dot", ".rtf", ".xls", ".ppt", ".pps"}))
		End Sub

		''' <summary>
		''' Returns the live dictionary, not a copy, so a caller that edits a list changes what
		''' every lookup in this class sees.
		''' </summary>
		Public Shared ReadOnly Property ExtensionsGroupDict As Dictionary(Of ExtensionGroup, List(Of String))
			Get
				Return _ExtensionsGroupDict
			End Get
		End Property

		''' <summary>
		''' Lowercases the input and tests membership in the group's list. The result is Nothing,
		''' not False, when the group has no list. In an If, VB treats Nothing like False, so
		''' GetFileType and GetImage just see a miss. A caller reading .Value for such a group would
		''' get InvalidOperationException.
		''' </summary>
		Public Shared Function IsExtensionInGroup([extension] As String, extensionGroup As ExtensionGroup) As Boolean?
			If ExtensionsGroupDict.ContainsKey(extensionGroup) Then
				Dim listOfExtensions = ExtensionsGroupDict(extensionGroup)
				Return listOfExtensions.Contains([extension].ToLower)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' Icon category between an extension string and Enums.Images. Members are numbered
		''' implicitly in declaration order, so inserting one renumbers every member after it.
		''' </summary>
		Public Enum ExtensionImage
			Unknown

			DocumentWord
			Document
			DocumentPdf
			DocumentExcel
			DocumentPowerPoint
			DocumentZip
			DocumentVisio
			DocumentInfoPath
			Mail
			Help

			Photo
			DocumentWord2007
			DocumentWordM2007
			DocumentExcel2007
			DocumentExcelM2007
			DocumentExcelCVS
			DocumentPowerPoint2007
			DocumentPowerPointM2007

			DocumentOutlook2007

			DocumentVisio2007

			GartaNia
			MindManager

			MSProjectMPD
			MSProjectMPP
			MSProjectMPT
			MSProjectMPX
			XPS
			Htm
			Html

			''' <summary>
			''' Adobe InDesign documents
			''' </summary>
			''' <remarks>PseudoFile</remarks>
			AdobeInDesignDocument

			'Photo Shop
			Photoshop

			'CAD
			AutoCad

			VCard
			Video

			WordDotx
			WordDotm

			WordPerfect

			ExcelODBCQuery
			PowerPointView
			OutlookAppointment
			NativeDocument
			NVSupportParticipantFile
			OneNote
			Odt
			Ods
			Odp
			Fbr
			Axure_Rp
			Document_Sound
			MindMaple
			TelericReporting
			MindView
			OneNoteToc
			ExtensionsWithImageFromPseudoFile
		End Enum

#End Region

		''' <summary>
		''' Uses its own case list, independent of the groups above. ".mpp" counts only when
		''' isProjectInstalled is True; Nothing and False both give False. Example: (".MPP", True)
		''' gives True, (".mpp", Nothing) gives False, and (".doc", True) gives False because only
		''' the Open XML family is listed.
		''' </summary>
		Public Shared Function IsExtensionOfficeForCheckinInOneDrive(ByVal extension As String, ByVal isProjectInstalled As Boolean?) As Boolean
			If String.IsNullOrEmpty(extension) Then Return False
			Select Case extension.ToLower
				Case ".docx", ".docm", ".dotx", ".dotm",
						 ".xlsx", ".xlsm", ".xltx", ".xltm",
						 ".pptx", ".pptm", ".potx", ".potm",
						 ".vsdx", ".vsdm"
					Return True
				Case ".mpp" 'MS Project
					If (isProjectInstalled.HasValue AndAlso isProjectInstalled.Value) Then
						Return True
					Else
						Return False
					End If
				Case Else
					Return False
			End Select
		End Function


		''' <summary>
		''' Collects the distinct quoted extensions found in a piece of source text, in order of
		''' first appearance. Returns Nothing for null or empty input and an empty list when nothing
		''' matches. Example: text containing ".doc", then ".rtf", then ".doc" again gives ".doc"
		''' and ".rtf".
		''' </summary>
		Public Shared Function DebugGetListAllExtensions(ByVal getExtensionImageText As String) As List(Of String)
			If (String.IsNullOrEmpty(getExtensionImageText)) Then Return Nothing


			'Regex: searching for extensions inside GetExtensionImage()
			Dim searchString As String = "\x22\x2E\w+\x22"

			' In the pattern, \x22 and \x2E are the regex escapes for a double quote and a dot. It
			' therefore matches a quoted dot followed by word characters, such as ".docx" together
			' with its quotes.
			Dim myReg2 As New Regex(searchString, RegexOptions.IgnoreCase)
			Dim myMatches2 As MatchCollection = myReg2.Matches(getExtensionImageText)

			Dim lst = New List(Of String)
			If (myMatches2.Count > 0) Then
				For Each match2 As Match In myMatches2
					If (match2.Success) Then
						Dim find2 As String = match2.Value
						If (String.IsNullOrEmpty(find2)) Then
							match2 = match2.NextMatch()
							Continue For
						End If
						' Strips the surrounding quotes that each match includes, leaving just the
						' dotted extension.
						find2 = find2.Trim(ControlChars.Quote)
						' Contains keeps the result free of duplicates at the cost of a linear
						' scan for every match.
						If (Not lst.Contains(find2)) Then
							lst.Add(find2)
						End If
						match2 = match2.NextMatch()
					Else
						Exit For
					End If
				Next
			End If
			Return lst
		End Function

		''' <summary>
		''' Returned by WayToHandleVersionOnFileSystem. CreateNewVersionInSameFolder has the value 0
		''' and is chosen for every extension except ".onetoc2".
		''' </summary>
		Public Enum WayToHandleVersionOnFileSystemEnum
			CreateNewVersionInSameFolder
			CreateNewVersionInSeparateFolderAndZip
		End Enum
	End Class

End Namespace
