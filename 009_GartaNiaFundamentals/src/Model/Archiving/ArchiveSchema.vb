' Exports one period's archive data as XML tables, each saved with a matching XSD, and then builds
' a table index that records the row count of every table. LoadSchemaAndExportXML runs the whole
' export. It loads, writes and releases the lookup tables one at a time, and it pages companies
' and persons and streams them straight to disk. It pages documents through LoadNextDocuments,
' which covers the main period's ready, not-supported and failed states before any previous
' periods. While documents are processed, LoadFile, LoadDocumentNotes and GetLocationId fill
' shared dictionaries of files, notes and locations, which are written after the document loop.
' The saved counts let CreateTableIndex run later, after several dictionaries have been set to
' Nothing.
Namespace Model.Archiving
    ''' <summary>
    ''' All loaded rows live in instance state, and nothing here clears the document, file, note or
    ''' location dictionaries. A second export on the same instance would therefore start with the
    ''' rows of the first.
    ''' </summary>
    Public Class ArchiveSchema
        Inherits ArchiveObject

        ''' <summary>
        ''' LogMessage raises this for each progress step. In Visual Basic, raising an event with no
        ''' handler attached does nothing, so callers that do not need progress can skip
        ''' subscribing.
        ''' </summary>
        Public Event WriteMessage(ByVal message As String)

        ''' <summary>
        ''' These values are passed as the state filter to Document.LoadByPeriod and compared with a
        ''' document's ReadyForArchiving. For the main period, LoadNextDocuments moves through them
        ''' in the order Ready, NotSupported, Failed.
        ''' </summary>
        Public Const NotSupportedDocumentState As Integer = 91
        Public Const FailedDocumentState As Integer = 92
        Public Const ReadyDocumentState As Integer = 1

        ''' <summary>
        ''' During the document table export these are written into ArchivingDiscardingCode for
        ''' not-supported and failed documents, together with a fixed discarding reason text.
        ''' </summary>
        Public Const NotSupportedDocumentId As Integer = 99999991
        Public Const FailedDocumentId As Integer = 99999992

        'documents
        Private _Documents As New GartaNiaDictionary(Of Integer, Document)
        ''' <summary>
        ''' LoadSchemaAndExportXML keys this by VirtualDocumentId, a running number from 1. The same
        ''' stored document loaded again from another period or state therefore gets a new key
        ''' instead of colliding on Add.
        ''' </summary>
        Private ReadOnly Property Documents As GartaNiaDictionary(Of Integer, Document)
            Get
                Return _Documents
            End Get
        End Property

        ''' <summary>
        ''' This is assigned only while its table is being exported and is set back to Nothing right
        ''' afterwards to release the rows. DocumentTypeCount keeps the row count for
        ''' CreateTableIndex.
        ''' </summary>
        Private _DocumentTypes As GartaNiaDictionary(Of Integer, DocumentType)
        Private ReadOnly Property DocumentTypes As GartaNiaDictionary(Of Integer, DocumentType)
            Get
                Return _DocumentTypes
            End Get
        End Property

        Private _DocumentTypeCount As Integer
        Private Property DocumentTypeCount As Integer
            Get
                Return _DocumentTypeCount
            End Get
            Set(value As Integer)
                _DocumentTypeCount = value
            End Set
        End Property

        ''' <summary>
        ''' This has the same lifecycle as _DocumentTypes: it is loaded, written, counted into
        ''' DocumentStatusesCount and then released.
        ''' </summary>
        Private _DocumentStatuses As GartaNiaDictionary(Of Integer, DocumentStatus)
        Private ReadOnly Property DocumentStatuses As GartaNiaDictionary(Of Integer, DocumentStatus)
            Get
                Return _DocumentStatuses
            End Get
        End Property

        Private _DocumentStatusesCount As Integer
        Private Property DocumentStatusesCount As Integer
            Get
                Return _DocumentStatusesCount
            End Get
            Set(value As Integer)
                _DocumentStatusesCount = value
            End Set
        End Property

        ''' <summary>
        ''' LoadDocumentNotes fills this across all exported documents. The first note seen for each
        ''' key is kept and later duplicates are ignored.
        ''' </summary>
        Private _DocumentNotes As New GartaNiaDictionary(Of Integer, DocumentNote)
        Private ReadOnly Property DocumentNotes As GartaNiaDictionary(Of Integer, DocumentNote)
            Get
                Return _DocumentNotes
            End Get
        End Property

        'files
        Private _Files As New GartaNiaDictionary(Of Integer, File)
        ''' <summary>
        ''' This caches every file referenced by a processed document, keyed by FileId. LoadFile
        ''' checks it first, so each file and its notes are fetched from the provider only once per
        ''' export.
        ''' </summary>
        Private ReadOnly Property Files As GartaNiaDictionary(Of Integer, File)
            Get
                Return _Files
            End Get
        End Property

        Private _FilesCount As Integer
        Private Property FilesCount As Integer
            Get
                Return _FilesCount
            End Get
            Set(value As Integer)
                _FilesCount = value
            End Set
        End Property

        ''' <summary>
        ''' This is loaded, exported and released like _DocumentTypes, and FileTypesCount keeps its
        ''' row count.
        ''' </summary>
        Private _FileTypes As GartaNiaDictionary(Of Integer, FileType)
        Private ReadOnly Property FileTypes As GartaNiaDictionary(Of Integer, FileType)
            Get
                Return _FileTypes
            End Get
        End Property

        Private _FileTypesCount As Integer
        Private Property FileTypesCount As Integer
            Get
                Return _FileTypesCount
            End Get
            Set(value As Integer)
                _FileTypesCount = value
            End Set
        End Property

        ''' <summary>
        ''' File statuses follow the same load, export and release cycle, with FileStatusesCount
        ''' kept for the index. File notes instead stay in memory and are filled only by
        ''' LoadFileNotes.
        ''' </summary>
        Private _FileStatuses As GartaNiaDictionary(Of Integer, FileStatus)
        Private _FileNotes As New GartaNiaDictionary(Of Integer, FileNote)
        Private ReadOnly Property FileStatuses As GartaNiaDictionary(Of Integer, FileStatus)
            Get
                Return _FileStatuses
            End Get
        End Property

        Private ReadOnly Property FileNotes As GartaNiaDictionary(Of Integer, FileNote)
            Get
                Return _FileNotes
            End Get
        End Property

        Private _FileStatusesCount As Integer
        Private Property FileStatusesCount As Integer
            Get
                Return _FileStatusesCount
            End Get
            Set(value As Integer)
                _FileStatusesCount = value
            End Set
        End Property

        'locations
        Private _Locations As New GartaNiaDictionary(Of Long, Location)
        ''' <summary>
        ''' The key is FormLocationKey(nodeId, nodeTypeId), not the LocationId, so equal node ids of
        ''' different node types get separate entries. The value carries the sequential LocationId
        ''' that document and file rows refer to.
        ''' </summary>
        Private ReadOnly Property Locations As GartaNiaDictionary(Of Long, Location)
            Get
                Return _Locations
            End Get
        End Property

        Private _ParentLocations As New GartaNiaDictionary(Of Long, Integer)
        Private ReadOnly Property ParentLocations As GartaNiaDictionary(Of Long, Integer)
            Get
                Return _ParentLocations
            End Get
        End Property

        ''' <summary>
        ''' FillLocationTypes fills this with fixed rows instead of loading them from the provider.
        ''' Its keys are the node type ids that GetLocationId handles.
        ''' </summary>
        Private _LocationTypes As New GartaNiaDictionary(Of Integer, LocationType)
        Private ReadOnly Property LocationTypes As GartaNiaDictionary(Of Integer, LocationType)
            Get
                Return _LocationTypes
            End Get
        End Property

        'users
        Private _Users As GartaNiaDictionary(Of Integer, User)
        ''' <summary>
        ''' Unlike the other lookup tables, Users is not released after its export, because
        ''' CreateTableIndex reads Users.Count. It stays Nothing until a load method has assigned
        ''' it.
        ''' </summary>
        Private ReadOnly Property Users As GartaNiaDictionary(Of Integer, User)
            Get
                Return _Users
            End Get
        End Property

        'companies
        Private _Companies As GartaNiaDictionary(Of Integer, Company)
        ''' <summary>
        ''' This holds only the current page returned by Company.LoadNext and is set to Nothing
        ''' after the export. CompaniesCount keeps the total across all pages.
        ''' </summary>
        Private ReadOnly Property Companies As GartaNiaDictionary(Of Integer, Company)
            Get
                Return _Companies
            End Get
        End Property

        Private _CompaniesCount As Integer
        Private Property CompaniesCount As Integer
            Get
                Return _CompaniesCount
            End Get
            Set(value As Integer)
                _CompaniesCount = value
            End Set
        End Property

        'persons
        Private _Persons As GartaNiaDictionary(Of Integer, Person)
        ''' <summary>
        ''' This holds one page of persons at a time. PersonsCount keeps the total that was streamed
        ''' to disk.
        ''' </summary>
        Private ReadOnly Property Persons As GartaNiaDictionary(Of Integer, Person)
            Get
                Return _Persons
            End Get
        End Property

        Private _PersonsCount As Integer
        Private Property PersonsCount As Integer
            Get
                Return _PersonsCount
            End Get
            Set(value As Integer)
                _PersonsCount = value
            End Set
        End Property

        Private _LocationId As Integer = 0
        ''' <summary>
        ''' Each read increments the counter before returning it, so ids start at 1 and every read
        ''' uses up an id. Read it only where a new Location is actually created.
        ''' </summary>
        Private ReadOnly Property NextLocationId As Integer
            Get
                _LocationId += 1
                Return _LocationId
            End Get
        End Property

        ''' <summary>
        ''' This is set during the document table export when a not-supported document has
        ''' IncludedInAPrevPeriod equal to 2. Nothing here resets it, so once True it stays True for
        ''' the instance.
        ''' </summary>
        Private _ContainsNotSupportedDocuments As Boolean
        Public Property ContainsNotSupportedDocuments As Boolean
            Get
                Return _ContainsNotSupportedDocuments
            End Get
            Set(value As Boolean)
                _ContainsNotSupportedDocuments = value
            End Set
        End Property

        ''' <summary>
        ''' This is raised under the same condition as ContainsNotSupportedDocuments, but for failed
        ''' documents.
        ''' </summary>
        Private _ContainsFailedDocuments As Boolean
        Public Property ContainsFailedDocuments As Boolean
            Get
                Return _ContainsFailedDocuments
            End Get
            Set(value As Boolean)
                _ContainsFailedDocuments = value
            End Set
        End Property

        ''' <summary>
        ''' This is the period whose documents LoadNextDocuments is paging. It starts as the main
        ''' period and then steps through PreviousPeriods.
        ''' </summary>
        Private _LoadDocumentsCurrentPeriod As Integer
        Private Property LoadDocumentsCurrentPeriod As Integer
            Get
                Return _LoadDocumentsCurrentPeriod
            End Get
            Set(value As Integer)
                _LoadDocumentsCurrentPeriod = value
            End Set
        End Property

        ''' <summary>
        ''' This is the state filter for the next page query. Only the main period goes through
        ''' Ready, NotSupported and Failed; previous periods use Ready only.
        ''' </summary>
        Private _LoadDocumentsCurrentState As Integer
        Private Property LoadDocumentsCurrentState As Integer
            Get
                Return _LoadDocumentsCurrentState
            End Get
            Set(value As Integer)
                _LoadDocumentsCurrentState = value
            End Set
        End Property

        ''' <summary>
        ''' This queue of earlier period ids comes from the period's PrevPeriods text.
        ''' LoadNextDocuments takes ids from the front, so the list is empty after a full export.
        ''' </summary>
        Private _PreviousPeriods As List(Of Integer)
        Private Property PreviousPeriods As List(Of Integer)
            Get
                Return _PreviousPeriods
            End Get
            Set(value As List(Of Integer))
                _PreviousPeriods = value
            End Set
        End Property

        ''' <summary>
        ''' Every loader in this class receives the provider passed here, through Me.Provider.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "Methods"
        Private Sub LogMessage(ByVal message As String)
            RaiseEvent WriteMessage(message)
        End Sub

        ''' <summary>
        ''' Obsolete with the error flag set, so any call fails at compile time. Unlike the export,
        ''' it loads only the ready state of one period and keeps only documents whose extension
        ''' passes Document.CheckDocumentExtension. It keys those documents by DocumentId.
        ''' </summary>
        <Obsolete("Obsolete", True)>
        Public Sub LoadSchemaForPeriod(ByVal periodId As Integer)
            FillLocationTypes()

            LogMessage("Loading Document types...")
            _DocumentTypes = DocumentType.LoadAll(Me.Provider)
            LogMessage("Loading Document statuses...")
            _DocumentStatuses = DocumentStatus.LoadAll(Me.Provider)
            LogMessage("Loading file typs...")
            _FileTypes = FileType.LoadAll(Me.Provider)
            LogMessage("Loading file statuses...")
            _FileStatuses = FileStatus.LoadAll(Me.Provider)
            LogMessage("Loading users...")
            _Users = User.LoadAll(Me.Provider)

            LogMessage("Correcting Manager...")

            ' Any Manager id that does not match a loaded user is set to 0. Every remaining
            ' Manager value therefore points to a row in the same Users table.
            For Each userItem In _Users
                If Not _Users.ContainsKey(userItem.Value.Manager) Then
                    userItem.Value.Manager = 0
                End If
            Next

            LogMessage("Loading companies...")

            LogMessage("Loading persons...")

            Dim lastDocumentId As Integer = 0

            LogMessage("Loading documents... ")
            ' Paging works with a RealDocumentId cursor: the last id seen is passed back so the
            ' next query continues after it, and an empty page ends the loop.
            Dim docList = Document.LoadByPeriod(Me.Provider, periodId, ReadyDocumentState, lastDocumentId, False)

            Do While docList.Count > 0
                LogMessage("Processing documents... ")
                For Each doc As KeyValuePair(Of Integer, Document) In docList
                    If Document.CheckDocumentExtension(doc.Value.Extension) Then
                        LoadFile(doc.Value.FileId)
                        doc.Value.LocationId = GetLocationId(doc.Value.ParentId, doc.Value.ParentTypeId)
                        Documents.Add(doc.Value.DocumentId, doc.Value)
                    End If
                    ' The cursor also moves past documents that failed the extension check, so the
                    ' next query resumes after this document whether or not it was kept.
                    lastDocumentId = doc.Value.RealDocumentId
                Next

                LogMessage("Loading next documents... ")
                docList = Document.LoadByPeriod(Me.Provider, periodId, ReadyDocumentState, lastDocumentId, False)
            Loop

            LogMessage("Correcting RefFileId...")
            ' This runs after every document's file has been loaded. A RefFileId that points to a
            ' file outside this export is cleared to 0, leaving only references to exported files.
            For Each fileItem As KeyValuePair(Of Integer, File) In Files
                If Not Files.ContainsKey(fileItem.Value.RefFileId) Then
                    fileItem.Value.RefFileId = 0
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns path combined with tableName and creates that folder if it is missing.
        ''' Directory.CreateDirectory also creates missing parent folders, so the Tables folder does
        ''' not need to exist beforehand.
        ''' </summary>
        Private Function CombineTablePath(ByVal path As String, ByVal tableName As String) As String
            Dim tablePath As String = System.IO.Path.Combine(path, tableName)
            If Not System.IO.Directory.Exists(tablePath) Then
                System.IO.Directory.CreateDirectory(tablePath)
            End If
            Return tablePath
        End Function

        ''' <summary>
        ''' Parses the period's PrevPeriods text into PreviousPeriods in the order written. An empty
        ''' or Nothing text leaves the list empty, and then only the main period is exported.
        ''' </summary>
        Private Sub LoadAndParsePrevPeriods(periodId As Integer)

            Dim p As Period = Period.LoadById(Provider, periodId)
            Dim pps As String = p.PrevPeriods

            PreviousPeriods = New List(Of Integer)
            If (Not String.IsNullOrEmpty(pps)) Then

                ' Primær formatering → altid komma-separeret
                Dim cleaned As String = pps.Replace(";", ",") _
                               .Replace(" ", ",") _
                               .Replace(",,", ",")
                ' Example: "3 ; 5" becomes "3 , 5", then "3,,,5", then "3,,5", because Replace
                ' makes one left-to-right pass without rescanning. Split then gives "3", "" and
                ' "5", and TryParse drops the empty part and any other non-numeric part.
                Dim parts() As String = cleaned.Split(","c)

                For i As Integer = 0 To parts.Length - 1
                    Dim v As Integer
                    If Integer.TryParse(parts(i), v) Then PreviousPeriods.Add(v)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Each table is written under path as Tables\&lt;folder&gt;\&lt;folder&gt;.xml plus a
        ''' .xsd, with the folder name taken from the type's Folder property. The order of steps
        ''' matters. LoadAndParsePrevPeriods must run before documents are paged. Documents must be
        ''' processed before the file, note and location tables are written, because those tables
        ''' are filled only as a side effect of processing documents.
        ''' </summary>
        Public Sub LoadSchemaAndExportXML(ByVal periodId As Integer, ByVal path As String)

            LoadAndParsePrevPeriods(periodId)

            LogMessage("Export started...")

            Dim tablesPath As String = System.IO.Path.Combine(path, "Tables")
            Dim folderName As String
            Dim tablePath As String
            Dim writer As System.Xml.XmlWriter

            Dim uriString As String
            ' The schema location URI needs forward slashes. When path is empty, uriString stays
            ' Nothing and String.Format renders it as empty text.
            If Not String.IsNullOrEmpty(path) Then
                uriString = path.Replace("\", "/")
            End If

            FillLocationTypes()

            LogMessage("Loading Document types...")
            _DocumentTypes = DocumentType.LoadAll(Me.Provider)
            LogMessage("Loading Document types are loaded...")

            folderName = New DocumentType(Me.Provider).Folder
            ' The local part of xsdURI points to the .xsd saved below, in the same Tables\<folder>
            ' layout as the .xml file.
            Dim xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            Dim doctypesXmlDoc As System.Xml.XmlDocument = CreateXMLDocument(folderName, xsdURI)

            LogMessage("Document types. Creating file path...")

            ' GetRowXmlElement builds each row with doctypesXmlDoc as the owner document, so the
            ' row can be appended directly under the table root.
            For Each dt In DocumentTypes
                doctypesXmlDoc.DocumentElement.AppendChild(dt.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            LogMessage("Document types. Creating xml document...")
            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            ' The XSD comes from the type's shared Instance and not from the loaded rows, so it is
            ' written even when the table has no rows.
            doctypesXmlDoc = DocumentType.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")
            LogMessage("Document types. Saving document...")

            ' The count is captured before the dictionary is dropped. After the next line
            ' DocumentTypes is Nothing, so CreateTableIndex can only use DocumentTypeCount.
            DocumentTypeCount = DocumentTypes.Count
            _DocumentTypes = Nothing

            'document statuses
            LogMessage("Loading Document statuses...")
            _DocumentStatuses = DocumentStatus.LoadAll(Me.Provider)

            folderName = New DocumentStatus(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each dt In DocumentStatuses
                doctypesXmlDoc.DocumentElement.AppendChild(dt.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = DocumentStatus.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            DocumentStatusesCount = DocumentStatuses.Count
            _DocumentStatuses = Nothing

            'file types
            LogMessage("Loading file types...")
            _FileTypes = FileType.LoadAll(Me.Provider)

            folderName = New FileType(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each dt In FileTypes
                doctypesXmlDoc.DocumentElement.AppendChild(dt.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = FileType.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            FileTypesCount = FileTypes.Count
            _FileTypes = Nothing

            'file statuses
            LogMessage("Loading file statuses...")
            _FileStatuses = FileStatus.LoadAll(Me.Provider)

            folderName = New FileStatus(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each dt In FileStatuses
                doctypesXmlDoc.DocumentElement.AppendChild(dt.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = FileStatus.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            FileStatusesCount = FileStatuses.Count
            _FileStatuses = Nothing

            'users
            LogMessage("Loading users...")
            _Users = User.LoadAll(Me.Provider)

            LogMessage("Correcting Manager...")

            For Each userItem In _Users
                If Not _Users.ContainsKey(userItem.Value.Manager) Then
                    userItem.Value.Manager = 0
                End If
            Next

            folderName = New User(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each dt In Users
                doctypesXmlDoc.DocumentElement.AppendChild(dt.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = User.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")
            'end users

            'companies
            LogMessage("Loading companies...")

            ' Companies and persons are streamed through an XmlWriter instead of being built in
            ' memory, so only one page of rows is held at a time. The table root and
            ' xsi:schemaLocation written here match what CreateXMLDocument builds.
            folderName = New Company(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            tablePath = CombineTablePath(tablesPath, folderName)

            Try
                Dim settings As New System.Xml.XmlWriterSettings()
                settings.Encoding = System.Text.Encoding.UTF8
                writer = System.Xml.XmlWriter.Create(tablePath & "\" & folderName & ".xml")
                writer.WriteStartElement(Nothing, "table", "http://www.sa.dk/xmlns/siard/1.0/schema0/" & folderName & ".xsd")
                writer.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
                writer.WriteAttributeString("xsi", "schemaLocation", Nothing, "http://www.sa.dk/xmlns/siard/1.0/schema0/" & folderName & ".xsd" & " " & xsdURI)

                Dim lastCompanyId As Integer = 0

                _Companies = Company.LoadNext(Me.Provider, lastCompanyId)
                Dim exportedCompanies = 0
                Do While Companies.Count > 0
                    LogMessage("Exporting companies...")
                    For Each item In Companies
                        ' At this point doctypesXmlDoc still holds the users XSD and serves only
                        ' as a factory for the row element. The element is never appended to it;
                        ' only its inner XML is copied into the stream.
                        Dim xe As System.Xml.XmlElement = item.Value.GetRowXmlElement(doctypesXmlDoc)
                        item.Value.AddCustomColumnValuesToRow(xe)
                        writer.WriteStartElement("row")
                        ' WriteRaw copies the column markup unescaped, so each streamed row
                        ' contains exactly what GetRowXmlElement and AddCustomColumnValuesToRow
                        ' produced.
                        writer.WriteRaw(New String(xe.InnerXml.ToArray))
                        writer.WriteEndElement()
                        ' The last CompanyId of the page becomes the cursor for the next LoadNext
                        ' call, and the loop ends when a page comes back empty.
                        lastCompanyId = item.Value.CompanyId
                    Next
                    exportedCompanies += Companies.Count
                    LogMessage($"Exported {exportedCompanies} companies. Loading...")
                    _Companies = Company.LoadNext(Me.Provider, lastCompanyId)
                Loop
                writer.WriteEndElement()
                ' Only this total survives, because _Companies is released on the next line and
                ' CreateTableIndex reads CompaniesCount.
                _CompaniesCount = exportedCompanies
                _Companies = Nothing
            Finally
                ' Flush and Close run in Finally, so the output file handle is released even if
                ' loading a page throws.
                writer.Flush()
                writer.Close()
            End Try

            doctypesXmlDoc = Company.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'persons
            folderName = New Person(Me.Provider).Folder
            ' Persons use the same streaming pattern as companies, paged by PersonId, with the
            ' company XSD document serving as the element factory.
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            tablePath = CombineTablePath(tablesPath, folderName)

            Try
                Dim settings As New System.Xml.XmlWriterSettings()
                settings.Encoding = System.Text.Encoding.UTF8
                writer = System.Xml.XmlWriter.Create(tablePath & "\" & folderName & ".xml")
                writer.WriteStartElement(Nothing, "table", "http://www.sa.dk/xmlns/siard/1.0/schema0/" & folderName & ".xsd")
                writer.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
                writer.WriteAttributeString("xsi", "schemaLocation", Nothing, "http://www.sa.dk/xmlns/siard/1.0/schema0/" & folderName & ".xsd" & " " & xsdURI)
                Dim lastPersonId As Integer = 0

                _Persons = Person.LoadNext(Me.Provider, lastPersonId)
                Dim exportedPersons = 0
                Do While Persons.Count > 0
                    LogMessage("Exporting persons...")
                    For Each item In Persons
                        Dim xe As System.Xml.XmlElement = item.Value.GetRowXmlElement(doctypesXmlDoc)
                        item.Value.AddCustomColumnValuesToRow(xe)
                        writer.WriteStartElement("row")
                        writer.WriteRaw(New String(xe.InnerXml.ToArray))
                        writer.WriteEndElement()
                        lastPersonId = item.Value.PersonId
                    Next
                    exportedPersons += Persons.Count
                    LogMessage($"Exported {exportedPersons} persons. Loading...")
                    _Persons = Person.LoadNext(Me.Provider, lastPersonId)
                Loop
                writer.WriteEndElement()
                _PersonsCount = exportedPersons
                _Persons = Nothing
            Finally
                writer.Flush()
                writer.Close()
            End Try

            doctypesXmlDoc = Person.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")
            'end persons

            Dim lastDocumentId As Integer = 0

            LogMessage("Loading documents... ")
            ' Paging starts in the main period with the ready state. LoadNextDocuments advances
            ' these two properties itself whenever a state or period has no more documents.
            LoadDocumentsCurrentState = ReadyDocumentState
            LoadDocumentsCurrentPeriod = periodId
            Dim docList = LoadNextDocuments(periodId, 0)

            ' Virtual ids count from 1 across all periods and states in load order, giving every
            ' exported document row its own id.
            Dim lastId As Integer = 1
            Do While docList.Count > 0
                LogMessage("Processing documents... ")
                For Each doc As KeyValuePair(Of Integer, Document) In docList
                    doc.Value.VirtualDocumentId = lastId
                    lastId += 1
                    LoadFile(doc.Value.FileId)
                    ' Notes are loaded after VirtualDocumentId is assigned, because
                    ' LoadDocumentNotes copies that id into each note.
                    LoadDocumentNotes(doc.Value)

                    doc.Value.LocationId = GetLocationId(doc.Value.ParentId, doc.Value.ParentTypeId)
                    Documents.Add(doc.Value.VirtualDocumentId, doc.Value)
                    ' The cursor handed to LoadNextDocuments is the stored RealDocumentId, since
                    ' virtual ids exist only inside this export.
                    lastDocumentId = doc.Value.RealDocumentId
                Next

                LogMessage("Loading next documents... ")
                docList = LoadNextDocuments(periodId, lastDocumentId)
                ' After each fetch, a batch taken from a previous period gets
                ' IncludedInAPrevPeriod set to 1. The document export below uses that value to
                ' swap in the version creation data.
                If LoadDocumentsCurrentPeriod <> periodId Then
                    For Each item In docList
                        item.Value.IncludedInAPrevPeriod = 1
                    Next
                End If
            Loop

            LogMessage("Correcting RefFileId...")
            For Each fileItem As KeyValuePair(Of Integer, File) In Files
                If Not Files.ContainsKey(fileItem.Value.RefFileId) Then
                    fileItem.Value.RefFileId = 0
                End If
            Next

            folderName = New Document(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each item As KeyValuePair(Of Integer, Document) In Documents

                'add standard discarding codes and reasons for not supported and failed documents
                Dim doSkip = 2, doAdd = 1
                ' Not-supported and failed documents stay in the table, but get DocumentId 0, the
                ' matching discarding code and reason text, and DeliveryType 3. The Contains flags
                ' are raised only when such a document has IncludedInAPrevPeriod equal to 2, a
                ' value this class never sets itself.
                If item.Value.ReadyForArchiving = NotSupportedDocumentState Then
                    If item.Value.IncludedInAPrevPeriod = doSkip Then
                        ContainsNotSupportedDocuments = True
                    End If
                    item.Value.DocumentId = 0
                    item.Value.ArchivingDiscardingCode = NotSupportedDocumentId
                    item.Value.ReasonForArchiveDiscarding = "Standardkassation, jf. Rigsarkivets retningslinjer"
                    item.Value.DeliveryType = 3
                End If
                If item.Value.ReadyForArchiving = FailedDocumentState Then
                    If item.Value.IncludedInAPrevPeriod = doSkip Then
                        ContainsFailedDocuments = True
                    End If
                    item.Value.DocumentId = 0
                    item.Value.ArchivingDiscardingCode = FailedDocumentId
                    item.Value.ReasonForArchiveDiscarding = "Dokument kasseret på grund af fejl i konverteringen"
                    item.Value.DeliveryType = 3
                End If
                ' Example: a document fetched from a previous period got IncludedInAPrevPeriod 1
                ' during paging. Here its Created and CreatedBy are replaced by VersionCreated and
                ' VersionCreatedBy before its row is built.
                If item.Value.IncludedInAPrevPeriod = doAdd Then
                    item.Value.Created = item.Value.VersionCreated
                    item.Value.CreatedBy = item.Value.VersionCreatedBy
                End If

                ' The row is appended before AddCustomColumnValuesToRow adds to it. Because xe is
                ' the same element object, the extra columns still appear in the saved document.
                Dim xe As System.Xml.XmlElement = item.Value.GetRowXmlElement(doctypesXmlDoc)
                doctypesXmlDoc.DocumentElement.AppendChild(xe)
                item.Value.AddCustomColumnValuesToRow(xe)
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = Document.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'document notes
            folderName = New DocumentNote(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            ' DocumentNotes now holds the notes of every exported document, already re-pointed to
            ' virtual document ids.
            For Each item As KeyValuePair(Of Integer, DocumentNote) In DocumentNotes
                doctypesXmlDoc.DocumentElement.AppendChild(item.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = DocumentNote.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'file
            folderName = New File(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            ' By this point Files holds every file loaded while documents were processed, with
            ' RefFileId already corrected.
            For Each fileItem As KeyValuePair(Of Integer, File) In Files
                Dim xe As System.Xml.XmlElement = fileItem.Value.GetRowXmlElement(doctypesXmlDoc)
                doctypesXmlDoc.DocumentElement.AppendChild(xe)
                fileItem.Value.AddCustomColumnValuesToRow(xe)
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = File.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'file note
            folderName = New FileNote(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            For Each item As KeyValuePair(Of Integer, FileNote) In FileNotes
                doctypesXmlDoc.DocumentElement.AppendChild(item.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = FileNote.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'location
            folderName = New Location(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            ' Locations includes every ancestor that GetLocationId created recursively, not only
            ' the direct parents of documents and files.
            For Each item As KeyValuePair(Of Long, Location) In Locations
                doctypesXmlDoc.DocumentElement.AppendChild(item.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = Location.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            'location type
            folderName = New LocationType(Me.Provider).Folder
            xsdURI = String.Format("file:///{0}/Tables/{1}/{1}.xsd", uriString, folderName)
            doctypesXmlDoc = CreateXMLDocument(folderName, xsdURI)

            ' These are the fixed rows added by FillLocationTypes at the start of the export.
            For Each item As KeyValuePair(Of Integer, LocationType) In LocationTypes
                doctypesXmlDoc.DocumentElement.AppendChild(item.Value.GetRowXmlElement(doctypesXmlDoc))
            Next

            tablePath = CombineTablePath(tablesPath, folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xml")

            doctypesXmlDoc = LocationType.Instance.GetTableXsd(folderName)
            doctypesXmlDoc.Save(tablePath & "\" & folderName & ".xsd")

            LogMessage("Export finished.")

        End Sub

        ''' <summary>
        ''' Returns the next non-empty page, moving on when the current period and state have
        ''' nothing left after lastDocumentId. In the main period the state goes Ready,
        ''' NotSupported, Failed, and after Failed the next id is taken from PreviousPeriods,
        ''' starting in Ready. A previous period moves on to the next queued id as soon as its ready
        ''' documents run out. When every source is used up, it returns the empty page, which ends
        ''' the caller's loop.
        ''' </summary>
        Private Function LoadNextDocuments(mainPeriod As Integer, lastDocumentId As Integer) As GartaNiaDictionary(Of Integer, Document)
            Dim nextDocuments As GartaNiaDictionary(Of Integer, Document)
            Dim lastId As Integer = lastDocumentId

            nextDocuments = Document.LoadByPeriod(Me.Provider, LoadDocumentsCurrentPeriod, LoadDocumentsCurrentState, lastDocumentId, False)
            If nextDocuments.Count = 0 Then
                'if there are no documents in state - switch state
                If LoadDocumentsCurrentPeriod = mainPeriod Then 'if the main period
                    If LoadDocumentsCurrentState = ReadyDocumentState Then     'if state is ready - switch to notsupported
                        LoadDocumentsCurrentState = NotSupportedDocumentState
                        ' The cursor restarts at 0 on every switch, because an id from the
                        ' previous state or period says nothing about where the new query should
                        ' begin.
                        lastId = 0
                    ElseIf LoadDocumentsCurrentState = NotSupportedDocumentState Then   'if state is notsupported - switch to failed
                        LoadDocumentsCurrentState = FailedDocumentState
                        lastId = 0
                    ElseIf LoadDocumentsCurrentState = FailedDocumentState Then
                        If PreviousPeriods.Count > 0 Then
                            LoadDocumentsCurrentPeriod = PreviousPeriods(0)
                            PreviousPeriods.RemoveAt(0)
                            LoadDocumentsCurrentState = ReadyDocumentState
                            lastId = 0
                        Else
                            Return nextDocuments
                        End If
                    End If
                Else
                    If PreviousPeriods.Count > 0 Then
                        LoadDocumentsCurrentPeriod = PreviousPeriods(0)
                        PreviousPeriods.RemoveAt(0)
                        LoadDocumentsCurrentState = ReadyDocumentState
                        lastId = 0
                    Else
                        Return nextDocuments
                    End If

                End If
                ' Each recursive call either returns a page or advances the state or period, so
                ' the depth is bounded. Example: main period 10 with PreviousPeriods [7] gives at
                ' most the sequence 10 Ready, 10 NotSupported, 10 Failed, 7 Ready, then the empty
                ' result.
                nextDocuments = LoadNextDocuments(mainPeriod, lastId)
            End If

            Return nextDocuments
        End Function

        ''' <summary>
        ''' Writes Indices\tableIndex.xml under archivePath, with one record count per table. It
        ''' must run after LoadSchemaAndExportXML, because Users and all the count properties are
        ''' filled only there. XmlDocument.Save does not create the Indices folder, so that folder
        ''' must already exist.
        ''' </summary>
        Public Sub CreateTableIndex(ByVal archiveName As String, ByVal archivePath As String, ByVal sqlQueries As String)
            Dim filePath = String.Format("{0}\Indices\tableIndex.xml", archivePath)

            Dim recordCounts As New Dictionary(Of ArchiveTable, Integer)
            ' Tables released after their export use their saved counts, while tables kept in
            ' memory report their live Count.
            recordCounts.Add(ArchiveTable.Document, Documents.Count)
            recordCounts.Add(ArchiveTable.File, Files.Count)
            recordCounts.Add(ArchiveTable.Company, CompaniesCount)
            recordCounts.Add(ArchiveTable.Person, PersonsCount)
            recordCounts.Add(ArchiveTable.Location, Locations.Count)
            recordCounts.Add(ArchiveTable.LocationType, LocationTypes.Count)
            recordCounts.Add(ArchiveTable.FileStatus, FileStatusesCount)
            recordCounts.Add(ArchiveTable.FileType, FileTypesCount)
            recordCounts.Add(ArchiveTable.FileNote, FileNotes.Count)
            recordCounts.Add(ArchiveTable.User, Users.Count)
            recordCounts.Add(ArchiveTable.DocumentNote, DocumentNotes.Count)
            recordCounts.Add(ArchiveTable.DocumentStatus, DocumentStatusesCount)
            recordCounts.Add(ArchiveTable.DocumentType, DocumentTypeCount)

            ' The backslashes in archivePath become forward slashes to form a valid file URI.
            Dim schemaUri = String.Format("file:///{0}/Schemas/standard/tableIndex.xsd", archivePath.Replace("\", "/"))
            Dim tableIndexXml = Table.GetTableIndexXml(schemaUri, recordCounts, sqlQueries)
            ' Setting InnerXml parses the string returned by Table.GetTableIndexXml, so malformed
            ' output throws here before anything is saved.
            Dim tableIndexDoc As New System.Xml.XmlDocument With {
                .InnerXml = tableIndexXml
            }
            tableIndexDoc.Save(filePath)
        End Sub

        ''' <summary>
        ''' Builds an empty table document: an XML declaration, then a table root whose default
        ''' namespace and the first half of xsi:schemaLocation both name tableName.xsd under
        ''' schema0. The second half of schemaLocation is the local XSD URI passed as path. Callers
        ''' append rows to DocumentElement.
        ''' </summary>
        Private Function CreateXMLDocument(ByVal tableName As String, ByVal path As String) As System.Xml.XmlDocument
            Const version As String = "schema0"

            Dim doc As New System.Xml.XmlDocument()
            Dim xmlDeclaration As System.Xml.XmlDeclaration = doc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)

            Dim root As System.Xml.XmlElement = doc.CreateElement("table")
            root.SetAttribute("xmlns", "http://www.sa.dk/xmlns/siard/1.0/" & version & "/" & tableName & ".xsd")
            root.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")

            Dim schemaName = version

            Dim attr As System.Xml.XmlAttribute = doc.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            attr.Value = "http://www.sa.dk/xmlns/siard/1.0/" & schemaName & "/" & tableName & ".xsd" & " " & path.Replace("\", "/")
            attr.Prefix = "xsi"
            root.Attributes.Append(attr)
            doc.AppendChild(root)

            ' The declaration is inserted before the root after the root has been added, so it
            ' stays the first node of the document.
            doc.InsertBefore(xmlDeclaration, root)

            Return doc
        End Function

        ''' <summary>
        ''' Loads a file only the first time its id is seen. Its location is resolved from RefFileId
        ''' and RefTypeId through GetLocationId, and its notes are loaded in the same step, so
        ''' FileNotes holds notes of cached files only.
        ''' </summary>
        Private Sub LoadFile(ByVal fileId As Integer)
            If Not Files.ContainsKey(fileId) Then
                Dim loadedFile As File = File.LoadById(Provider, fileId)
                loadedFile.LocationId = GetLocationId(loadedFile.RefFileId, loadedFile.RefTypeId)
                Files.Add(loadedFile.FileId, loadedFile)
                LoadFileNotes(loadedFile.FileId)
            End If
        End Sub

        ''' <summary>
        ''' Notes are fetched by the stored RealDocumentId and then re-pointed to the document's
        ''' VirtualDocumentId, so they join to the exported document rows. A note key that is
        ''' already present keeps its first owner and is not re-pointed.
        ''' </summary>
        Private Sub LoadDocumentNotes(ByVal doc As Document)

            Dim notes As GartaNiaDictionary(Of Integer, DocumentNote) = DocumentNote.LoadList(Provider, doc.RealDocumentId)
            For Each note In notes
                If Not DocumentNotes.ContainsKey(note.Key) Then
                    DocumentNotes.Add(note.Key, note.Value)
                    note.Value.DocumentId = doc.VirtualDocumentId
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds the notes of one file, keeping the first entry for each key. LoadFile calls it only
        ''' when the file is first cached.
        ''' </summary>
        Private Sub LoadFileNotes(ByVal fileId As Integer)

            Dim notes As GartaNiaDictionary(Of Integer, FileNote) = FileNote.LoadList(Provider, fileId)
            For Each note In notes
                If Not FileNotes.ContainsKey(note.Key) Then
                    FileNotes.Add(note.Key, note.Value)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds the five fixed location types, whose ids 1 to 5 are the node types GetLocationId
        ''' handles. These are the only rows written to the location type table.
        ''' </summary>
        Private Sub FillLocationTypes()
            Dim lt As New LocationType(Me.Provider)
            lt = New LocationType(Me.Provider)
            lt.TypeId = 1
            lt.Title = "Forretningsenhed"

            LocationTypes.Add(lt.TypeId, lt)

            lt = New LocationType(Me.Provider)
            lt.TypeId = 2
            lt.Title = "Arkivskab"

            LocationTypes.Add(lt.TypeId, lt)

            lt = New LocationType(Me.Provider)
            lt.TypeId = 4
            lt.Title = "Dokumentmappe"

            LocationTypes.Add(lt.TypeId, lt)

            lt = New LocationType(Me.Provider)
            lt.TypeId = 3
            lt.Title = "Sag"

            LocationTypes.Add(lt.TypeId, lt)

            lt = New LocationType(Me.Provider)
            lt.TypeId = 5
            lt.Title = "Dokument"

            LocationTypes.Add(lt.TypeId, lt)
        End Sub

        ''' <summary>
        ''' Returns the LocationId for a node. On the first request it creates the Location and,
        ''' recursively, any missing ancestors; later requests are answered from the Locations
        ''' cache. It returns 0 without caching when the node cannot be loaded, so that node is
        ''' looked up again on the next request.
        ''' </summary>
        Private Function GetLocationId(ByVal nodeId As Integer, ByVal nodeTypeId As Integer) As Integer
            Dim locationKey As Long = FormLocationKey(nodeId, nodeTypeId)

            If Locations.ContainsKey(locationKey) Then
                Return Locations(locationKey).LocationId
            End If

            Dim l As New Location(Provider)
            'OU
            If nodeTypeId = 1 Then
                Dim ou As OrganizationalUnit = OrganizationalUnit.LoadById(Me.Provider, nodeId, False)
                If ou Is Nothing Then
                    Return 0
                End If

                ' The parent is resolved before NextLocationId is read, so ancestors are numbered
                ' before this node. The same holds unconditionally in the branches for types 2 to
                ' 5. The later call for ParentLocationId normally just reads the cached parent id.
                If ou.ParentId > 0 Then GetLocationId(ou.ParentId, ou.ParentType)

                l.LocationId = NextLocationId
                l.NodeId = ou.OrganizationalUnitId
                l.NodeType = 1
                l.ParentNode = ou.ParentId
                l.ParentType = ou.ParentType
                l.Title = ou.Name

                l.ParentLocationId = GetLocationId(ou.ParentId, ou.ParentType)

                Locations.Add(locationKey, l)

                Return l.LocationId
            End If
            'ou folder
            If nodeTypeId = 2 Then
                Dim ouf As OUFolder = OUFolder.LoadById(Me.Provider, nodeId, False)
                If ouf Is Nothing Then
                    Return 0
                End If

                GetLocationId(ouf.ParentId, ouf.ParentType)

                l.LocationId = NextLocationId
                l.NodeId = ouf.OUFolderId
                l.NodeType = 2
                l.ParentNode = ouf.ParentId
                l.ParentType = ouf.ParentType
                l.Title = ouf.Name

                l.ParentLocationId = GetLocationId(ouf.ParentId, ouf.ParentType)

                Locations.Add(locationKey, l)
            ElseIf nodeTypeId = 4 Then
                Dim uf As FileFolder = FileFolder.LoadById(Provider, nodeId, False)
                If uf Is Nothing Then
                    Return 0
                End If

                GetLocationId(uf.ParentId, uf.ParentType)

                l.LocationId = NextLocationId
                l.NodeId = uf.Id
                l.NodeType = 4
                l.ParentNode = uf.ParentId
                l.ParentType = uf.ParentType
                l.Title = uf.Name

                l.ParentLocationId = GetLocationId(uf.ParentId, uf.ParentType)

                Locations.Add(locationKey, l)
            ElseIf nodeTypeId = 3 Then
                ' The type is fully qualified here, so this is the Fundamentals model file
                ' regardless of how File resolves elsewhere in this class. Its parent is given by
                ' RefNodeId and NodeType.
                Dim f As GartaNia.Fundamentals.Model.File = GartaNia.Fundamentals.Model.File.LoadById(Provider, nodeId, False, False, True, True, False, False)
                If f Is Nothing Then
                    Return 0
                End If

                GetLocationId(f.RefNodeId, f.NodeType)

                l.LocationId = NextLocationId
                l.NodeId = f.Id
                l.NodeType = 3
                l.ParentNode = f.RefNodeId
                l.ParentType = f.NodeType
                l.Title = f.Title

                l.ParentLocationId = GetLocationId(f.RefNodeId, f.NodeType)

                Locations.Add(locationKey, l)
            ElseIf nodeTypeId = 5 Then
                Dim d As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(Provider, nodeId, False, False, False, False, False, False, False)
                If d Is Nothing Then
                    Return 0
                End If

                GetLocationId(d.ParentId, d.ParentType)

                l.LocationId = NextLocationId
                l.NodeId = d.Id
                l.NodeType = 5
                l.ParentNode = d.ParentId
                l.ParentType = d.ParentType
                l.Title = d.Title

                l.ParentLocationId = GetLocationId(d.ParentId, d.ParentType)

                Locations.Add(locationKey, l)
            Else
                LogMessage("Unsupported nodeTypeId - " & nodeTypeId.ToString())
            End If

            Return l.LocationId

        End Function

        ''' <summary>
        ''' Packs both ids into one Long: nodeId shifted left by 30 bits, plus nodeTypeId. Example:
        ''' nodeId 5 with type 3 gives 5 × 1073741824 + 3 = 5368709123. Type ids 1 to 5 fit well
        ''' below 2^30, so different pairs give different keys.
        ''' </summary>
        Private Function FormLocationKey(ByVal nodeId As Integer, nodeTypeId As Integer) As Long
            Dim part1 As Long = nodeId
            Dim part2 As Long = nodeTypeId

            ' part1 is already a Long at this point. An Integer shifted by 30 would lose its high
            ' bits and make different nodes share a key.
            part1 = part1 << 30
            Dim res As Long = part1 + part2

            Return res
        End Function
#End Region

    End Class

End Namespace
