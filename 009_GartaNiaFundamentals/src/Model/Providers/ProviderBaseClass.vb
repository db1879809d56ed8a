' Abstract base for providers that cache an object list as a local XML file. The shared SaveString
' turns a Job into a NodeType through GetNodeTypeByJob and asks Provider for the cache provider of
' that node type. It then writes the XML to that provider's OfflineStoragePath, wrapped in a
' cachedData root stamped with the node type's modification-log value. Instances read the same
' file back through GetRootNode, as raw inner XML, as the first nested element or as just the
' stamp, and ClearCashe deletes it with any related files. Derived classes choose the path, node
' type and related paths by overriding the three properties.
Imports System.Security
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers

   Public MustInherit Class ProviderBaseClass

#Region "Constants"
      'work with XML
      Private Const ROOT_NODE_NAME As String = "cachedData"
      ''' <summary>
      ''' Attribute on the root element that holds the stamp; SaveOfflineFile always writes it, and
      ''' GetLastModifiedDate reports -1 when it is absent.
      ''' </summary>
      Private Const LAST_MODIFIED_ATTRIBUTE_NAME As String = "lastModified"

#End Region

      ''' <summary>
      ''' Protected, so only derived classes can be created; the shared members below work without
      ''' any instance.
      ''' </summary>
      Protected Sub New()

      End Sub

      Public Overridable ReadOnly Property OfflineStoragePath As String
         Get
            ' IsOfflineExists, GetRootNode and ClearCashe read this on every call, and SaveString
            ' writes to the cache provider's value, so an override must return the same path each
            ' time or reads and writes will target different files.
            Return String.Empty
         End Get
      End Property

      'This is node type for cach and modification log
      Public Overridable ReadOnly Property NodeType As NodeType
         Get
            ' UnknownIllegal is the same value GetNodeTypeByJob returns for an unmapped job, which
            ' SaveString treats as nothing to cache.
            Return NodeType.UnknownIllegal
         End Get
      End Property

      Public Overridable ReadOnly Property OfflineRelatedStoragePathListToDelete As String()
         Get
            ' Files ClearCashe removes after the main file; with this empty default, only
            ' OfflineStoragePath is deleted.
            Return New String() {}
         End Get
      End Property

#Region "Methods"

      ''' <summary>
      ''' Tests inclusive First..Last ranges of the Job enum in the order written, and the first
      ''' range containing the value wins, so an earlier Case would decide if two ranges overlapped.
      ''' Example: any job between SearchCriteriaViewFirst and SearchCriteriaViewLast yields
      ''' SearchCriteria. A value outside every range yields UnknownIllegal.
      ''' </summary>
      Public Shared Function GetNodeTypeByJob(job As Job) As NodeType

         Select Case job
            Case Job.SearchResultViewListFirst To Job.SearchResultViewListLast
               Return NodeType.SearchResultViews
            Case Job.PivotTableViewsViewFirst To Job.PivotTableViewsViewLast
               Return NodeType.PivotTableViews
            Case Job.SearchCriteriaViewFirst To Job.SearchCriteriaViewLast
               Return NodeType.SearchCriteria
            Case Job.SearchViewFirst To Job.SearchViewLast
               Return NodeType.SearchSetting
            Case Job.DocumentTemplateFirst To Job.DocumentTemplateLast
               Return NodeType.DocumentTypeMailMerge
            Case Job.MailMergesFirst To Job.MailMergesLast
               Return NodeType.MailMergeList
            Case Job.DocumentTypeFirst To Job.DocumentTypeLast
               Return NodeType.DocumentType
            Case Job.ProfileGroupFirst To Job.ProfileGroupLast
               Return NodeType.ProfileGroup
            Case Job.FileRetentionSchemeTypeFirst To Job.FileRetentionSchemeTypeLast
               Return NodeType.FileRetentionSchemeType
            Case Job.WorkflowViewFirst To Job.WorkflowViewLast
               Return NodeType.Workflow
            Case Job.MetadataSetFirst To Job.MetadataSetLast
               Return NodeType.MetadataSet
            Case Job.DocumentTypeGroupFirst To Job.DocumentTypeGroupLast
               Return NodeType.DocumentTypeGroup
            Case Job.MetadataSetGroupFirst To Job.MetadataSetGroupLast
               Return NodeType.MetadataSetGroup
            Case Job.MetadataCardFirst To Job.MetadataCardLast
               Return NodeType.MetadataCardFolder
            Case Job.MetadataSetGroupTypeFirst To Job.MetadataSetGroupTypeLast
               Return NodeType.MetadataSetGroupType
            Case Job.DocumentTypeGroupTypeFirst To Job.DocumentTypeGroupTypeLast
               Return NodeType.DocumentTypeGroupType
            Case Job.RetentionPolicyFirst To Job.RetentionPolicyLast
               Return NodeType.RetentionPolicies
            Case Job.SubareaFirst To Job.SubareaLast
               Return NodeType.Subarea
            ' A second Job range that shares the Subarea node type, so saving or clearing for a
            ' job in either range touches the same cache.
            Case Job.SubareaSelectRecordFirst To Job.SubareaSelectRecordLast
               Return NodeType.Subarea
            Case Job.UserOutOfOfficeFirst To Job.UserOutOfOfficeLast
               Return NodeType.UserOutOfOffice
            Case Job.DataEntryFormFirst To Job.DataEntryFormLast
               Return NodeType.DataEntryFormList
            Case Job.DataEntryTemplateFirst To Job.DataEntryTemplateLast
               Return NodeType.DataEntryTemplateList
            Case Job.RuntimeMfRuleFirst To Job.RuntimeMfRuleLast
               Return NodeType.RuntimeMFRule
            Case Job.TemplatePackageFirst To Job.TemplatePackageLast
               Return NodeType.TemplatePackage
            Case Job.ProfilePackageFirst To Job.ProfilePackageLast
               Return NodeType.TemplateProfile
            Case Job.GeneratedXMLMetadataStructureDefinitionFirst To Job.GeneratedXMLMetadataStructureDefinitionLast
               Return NodeType.GeneratedXMLMetadataStructureDefinition
            Case Job.MailMergeWizardFirst To Job.MailMergeWizardLast
               Return NodeType.DocumentTypeMailMergeWizard
            Case Job.ProjectGroupFirst To Job.ProjectGroupLast
               Return NodeType.ProjectGroup
            Case Job.ProjectViewFirst To Job.ProjectViewLast
               Return NodeType.Project
            Case Job.DocumentTypeFolderFirst To Job.DocumentTypeFolderLast
               Return NodeType.DocumentTypeFolder
            Case Job.ProjectExplorerViewFirst To Job.ProjectExplorerViewLast
               Return NodeType.ProjectExplorer
            Case Job.ProjectGroupTypeFirst To Job.ProjectGroupTypeLast
               Return NodeType.ProjectGroupType
            Case Job.ManualCommissionFolderFirst To Job.ManualCommissionFolderLast
               Return NodeType.ManualCommissionFolder
            Case Job.SchemeWithManualCommissionReferenceFirst To Job.SchemeWithManualCommissionReferenceLast
               Return NodeType.SchemeWithManualCommissionReference
            Case Job.ManualCommissionReferenceFirst To Job.ManualCommissionReferenceLast
               Return NodeType.ManualCommissionReference
            Case Job.CPRPersonRegisterFirst To Job.CPRPersonRegisterLast
               Return NodeType.CprRegister
            Case Job.UnitOfMeasurementFirst To Job.UnitOfMeasurementLast
               Return NodeType.UnitOfMeasurement
            Case Job.DocumentTypeGroupFolderFirst To Job.DocumentTypeGroupFolderLast
               Return NodeType.DocumentTypeGroupFolder
            Case Job.WorkplaceFirst To Job.WorkplaceLast
               Return NodeType.WorkPlace
            Case Else
               Return NodeType.UnknownIllegal
         End Select

      End Function

      'saves string to offline file
      Public Shared Sub SaveString(objectListXmlString As String, job As Job)

         ' Nothing is saved for a null or empty string, or when there is no shared online
         ' provider, because the modification log below is read through that provider.
         If Not String.IsNullOrEmpty(objectListXmlString) AndAlso
            Provider.SharedOnlineProvider IsNot Nothing Then

            Dim jobNodeType As NodeType = GetNodeTypeByJob(job)

            If jobNodeType <> NodeType.UnknownIllegal Then
               ' Resolves the provider that owns the cache file for this node type; the file goes
               ' to that provider's path, not to any instance of this class.
               Dim cacheProvider As ProviderBaseClass = Provider.GetCacheProviderByNodeType(jobNodeType)

               If cacheProvider IsNot Nothing Then
                  ' Stays 0 when no modification log exists for the node type, so the file is then
                  ' stamped 0 instead of being left without the attribute.
                  Dim lastModified As Double

                  Dim nodeModificationLog As ModificationLog = ModificationLog.LoadByNodeType(Provider.SharedOnlineProvider, jobNodeType)
                  If nodeModificationLog IsNot Nothing Then
                     lastModified = nodeModificationLog.LastModified

                  End If

                  ' Example: a job in the SearchResultViewList range with a log value of 12 writes
                  ' the XML under cachedData lastModified="12" to the SearchResultViews cache
                  ' provider's path.
                  SaveOfflineFile(cacheProvider.OfflineStoragePath, objectListXmlString, lastModified)
               End If
            End If
         End If
      End Sub

      'clears cache for this provider using job
      Public Shared Sub ClearCashe(ByVal job As Job)

         ' Delegates to Provider by node type; a job outside every range is passed on as
         ' UnknownIllegal.
         Provider.ClearCashe(GetNodeTypeByJob(job))

      End Sub

      'checks if the offline file exists for this folder
      Public Function IsOfflineExists() As Boolean

         Return Global.GartaNia.Fundamentals.Functions.File.FileExists(OfflineStoragePath)

      End Function

      'returns the last modified value stored in the offline file
      Public Function GetLastModifiedDate() As Double

         ' -1 means no stamp could be read: no file, a file that fails to parse, a root with
         ' another name, or a missing attribute. A file that SaveString wrote without a
         ' modification log carries a stored 0 instead.
         Dim lastModified As Double = -1

         Dim rootNode As XmlElement = GetRootNode()
         If rootNode IsNot Nothing AndAlso rootNode.Attributes(LAST_MODIFIED_ATTRIBUTE_NAME) IsNot Nothing Then
            ' The raw attribute text goes to the library's Double.ParseString with 0 as its second
            ' argument; SaveOfflineFile produced that text with Double.ToString under the current
            ' culture.
            lastModified = Global.GartaNia.Fundamentals.Functions.Double.ParseString(GetString(rootNode, LAST_MODIFIED_ATTRIBUTE_NAME), 0)
         End If

         Return lastModified

      End Function

      'returns the xml metaStructure of an object list from the offline file
      'string load is used to load the cache to send it to the client for display
      Protected Function LoadXmlString() As String

         'Default to empty string
         Dim xmlString As String = String.Empty

         ' An empty string comes back both when there is no file and when GetRootNode cannot parse
         ' it.
         If IsOfflineExists() Then
            Dim rootNode As XmlElement = GetRootNode()
            'Check if a root node exists
            If rootNode IsNot Nothing Then
               ' InnerXml is the content SaveOfflineFile was given without its wrapper, so a save
               ' followed by this load returns the same markup, up to XML normalisation.
               xmlString = rootNode.InnerXml

            End If
         End If

         Return xmlString

      End Function

      'returns the xml metaStructure of an object list from the offline file
      'xml load is used to identify new or modified records in cache
      Protected Function LoadXml() As XmlElement

         ' Returns the root's grandchild: for content "<list><item/></list>" saved by
         ' SaveOfflineFile this is the item element. Nothing comes back when there is no file or
         ' no readable root.
         Dim firstElement As XmlElement

         If IsOfflineExists() Then
            Dim rootNode As XmlElement = GetRootNode()
            'Check if a root node exists
            If rootNode IsNot Nothing Then
               'we know that first element is always root, so any object and in nested list we have these first two levels
               firstElement = CType(rootNode.ChildNodes(0).ChildNodes(0), XmlElement)
               Return firstElement
            End If
         End If

         Return Nothing

      End Function

      'clears offline file
      Public Sub ClearCashe()

         ' deleteFileError is reset before each DeleteFile call and never read afterwards, so one
         ' file's error text does not carry into the next call and nothing is reported to the
         ' caller.
         Dim deleteFileError As String = ""
         Global.GartaNia.Fundamentals.Functions.File.DeleteFile(OfflineStoragePath, deleteFileError)

         ' Related paths are deleted after the main file, in the order the override returns them.
         For Each relatedFileToDelete As String In OfflineRelatedStoragePathListToDelete
            deleteFileError = ""
            Global.GartaNia.Fundamentals.Functions.File.DeleteFile(relatedFileToDelete, deleteFileError)
         Next
      End Sub

      'saves a string in the cache
      Friend Shared Sub SaveOfflineFile(fileName As String, content As String, lastModified As Double)

         ' The folder is created first because XmlDocument.Save does not create missing
         ' directories.
         Folder.CheckExistsOrCreateFolder(System.IO.Path.GetDirectoryName(fileName))

         Dim xmlDoc As New XmlDocument
         ' The empty standalone argument leaves the standalone attribute out of the declaration.
         Dim xmlDeclaration As XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
         Dim rootNode As XmlElement = xmlDoc.CreateElement(ROOT_NODE_NAME)

         ' Double.ToString uses the current culture, so a fractional stamp is written with that
         ' culture's decimal separator.
         rootNode.SetAttribute(LAST_MODIFIED_ATTRIBUTE_NAME, lastModified.ToString())

         ' Setting InnerXml parses content as a fragment under cachedData, so malformed content
         ' throws here, before any file is written.
         rootNode.InnerXml = content
         ' DocumentElement is still Nothing at this point, so InsertBefore places the declaration
         ' as the first child, and the root appended next follows it.
         xmlDoc.InsertBefore(xmlDeclaration, xmlDoc.DocumentElement)
         xmlDoc.AppendChild(rootNode)

         Try
            ' Save overwrites any existing file at fileName.
            xmlDoc.Save(fileName)
         Catch ex As Exception
            'A race condition could occur
            Threading.Thread.Sleep(500)
            ' This is the only retry, made after half a second; if it fails too, the exception
            ' reaches the caller.
            xmlDoc.Save(fileName)
         End Try
      End Sub

      'returns the metastructure node - caller needs to know the structure of the stored xml - no standard API possible
      Protected Function GetRootNode() As XmlElement

         ' Reparses the whole file on every call, so GetLastModifiedDate, LoadXmlString and
         ' LoadXml each pay a full load. Any load or parse exception is swallowed and yields
         ' Nothing.
         Dim rootNode As XmlElement = Nothing

         If Global.GartaNia.Fundamentals.Functions.File.FileExists(OfflineStoragePath) Then
            Try
               Dim doc As New XmlDocument
               doc.Load(OfflineStoragePath)
               ' SelectSingleNode on the document matches only a top-level element named
               ' cachedData, and TryCast gives Nothing for anything else.
               rootNode = TryCast(doc.SelectSingleNode(ROOT_NODE_NAME), XmlElement)
            Catch ex As Exception
            End Try
         End If

         Return rootNode
      End Function

#End Region

#Region "XML"

      ''' <summary>
      ''' A missing attribute gives an empty string rather than Nothing, and the typed readers below
      ''' then parse that string.
      ''' </summary>
      Protected Shared Function GetString(currentElement As XmlElement, attributeName As String) As String

         Dim attribute As XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem(attributeName), XmlAttribute)

         If attribute IsNot Nothing Then
            Return attribute.Value
         Else
            Return ""
         End If

      End Function

      Protected Function GetInteger(currentElement As XmlElement, attributeName As String) As Integer

         ' Integer.Parse uses the current culture and throws FormatException on the empty string
         ' returned for a missing attribute, so the attribute has to be present.
         Return Integer.Parse(GetString(currentElement, attributeName))

      End Function

      Protected Function GetLong(currentElement As XmlElement, attributeName As String) As Long

         ' Same contract as GetInteger over the Long range; text beyond that range throws
         ' OverflowException.
         Return Long.Parse(GetString(currentElement, attributeName))

      End Function

      Protected Shared Function GetBoolean(currentElement As XmlElement, attributeName As String) As Boolean

         ' XmlConvert accepts true, false, 1 and 0, so the 1/0 text written by the Boolean
         ' SetAttribute reads back correctly; empty or other text throws.
         Return XmlConvert.ToBoolean(GetString(currentElement, attributeName))

      End Function

      ''' <summary>
      ''' Accepts only unsigned decimal text with at most one separator. For "12.5" the dot is
      ''' replaced by the current culture's separator before parsing, so under a comma culture it
      ''' becomes "12,5" and parses as 12.5. "12", "12." and "12,5" also parse.
      ''' </summary>
      Protected Function GetDouble(currentElement As XmlElement, attributeName As String) As Double

         Dim doubleValueString As String = GetString(currentElement, attributeName)

         If Regex.IsMatch(doubleValueString, "^\d+\.?\d*$") Then
            'We parse string with '.' where '.' is English NumberDecimalSeparator
            Return Double.Parse(doubleValueString.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
         ElseIf Regex.IsMatch(doubleValueString, "^\d+\,?\d*$") Then
            'We parse string with ',' where ',' is nonEnglish NumberDecimalSeparator
            Return Double.Parse(doubleValueString.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
         End If

         ' Reached for a missing attribute and for any text both patterns reject, such as
         ' negatives, exponents or grouped thousands, so the caller sees the same 0.0 as for a
         ' stored zero.
         Return 0.0

      End Function

      Protected Function GetDate(currentElement As XmlElement, attributeName As String) As Date

         ' Parses with the current culture and throws on an empty attribute. Text in the "u" form
         ' written by the Date SetAttribute ends in Z, which Date.Parse reads as UTC and converts
         ' to local time.
         Return Date.Parse(GetString(currentElement, attributeName))

      End Function

      Protected Sub SetAttribute(currentElement As XmlElement, attributeName As String, attributeValue As String)

         ' XmlAttributeCollection.Append replaces an existing attribute of the same name, so
         ' setting twice leaves one attribute holding the latest value. The attribute is created
         ' from the element's own OwnerDocument, as Append requires.
         CType(currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute(attributeName)), XmlAttribute).Value = attributeValue

      End Sub

      Protected Sub SetAttribute(currentElement As XmlElement, attributeName As String, attributeValue As Integer)

         SetAttribute(currentElement, attributeName, attributeValue.ToString())

      End Sub

      Protected Sub SetAttribute(currentElement As XmlElement, attributeName As String, attributeValue As Double)

         ' Culture-sensitive ToString: 1.5 is written as "1,5" under a comma culture, a form
         ' GetDouble's second pattern reads back.
         SetAttribute(currentElement, attributeName, attributeValue.ToString())

      End Sub

      Protected Sub SetAttribute(currentElement As XmlElement, attributeName As String, attributeValue As Date)

         ' Converts to UTC and writes the sortable "u" pattern with a trailing Z; ToUniversalTime
         ' treats a Date of Unspecified kind as local.
         SetAttribute(currentElement, attributeName, CStr(attributeValue.ToUniversalTime().ToString("u")))
      End Sub

      Protected Sub SetAttribute(currentElement As XmlElement, attributeName As String, attributeValue As Boolean)

         ' CInt(True) is -1 in Visual Basic, so Math.Abs turns True into 1 while False stays 0,
         ' giving the 1/0 text GetBoolean accepts.
         SetAttribute(currentElement, attributeName, Math.Abs(CInt(attributeValue)).ToString())

      End Sub

#End Region

      '========================================
      Protected ReadOnly Property AvoidPreloadingLazyProperties As Boolean
         Get
            ' Reads the request context flag on every access rather than caching it.
            Return ProviderRequestContext.AvoidPreloadingLazyProperties
         End Get
      End Property


   End Class

End Namespace
