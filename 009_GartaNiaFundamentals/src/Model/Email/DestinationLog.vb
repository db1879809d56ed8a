' Base type for remembered e-mail destinations. Each entry ties an address and display name to a
' target record (TableId plus RecordId) for a user, along with import settings, a path and a
' last-used time. Concrete subclasses pick the target kind. ToXml and FromXml serialize them,
' choosing the subclass from the element's tag name and nesting the attached File or FileFolder
' and any PathElement children. Save lower-cases the address before handing the object to the
' provider's DestinationLog store. The shared Load and Delete methods check the provider and then
' delegate to that same store.
Namespace Model.Email
    Public MustInherit Class DestinationLog
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' An ordered PathElement list. ToXml writes one child per element, and FromXml rebuilds
        ''' the list from PathElement children.
        ''' </summary>
        Private _Path As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement)
        Public Property Path As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement)
            Get
                Return _Path
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement))
                _Path = value
            End Set
        End Property

        Private _UserId As Integer
        Public Property UserId As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal value As Integer)
                _UserId = value
            End Set
        End Property

        Private _UserName As String
        Public Property UserName As String
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
            End Set
        End Property

        Private _TableId As GartaNia.Fundamentals.Enums.TableId
        Public Property TableId As GartaNia.Fundamentals.Enums.TableId
            Get
                Return _TableId
            End Get
            Set(ByVal value As GartaNia.Fundamentals.Enums.TableId)
                _TableId = value
            End Set
        End Property

        ''' <summary>
        ''' Only code in this assembly can set this, as the subclasses' Create methods and FromXml
        ''' do.
        ''' </summary>
        Private _RecordId As Integer
        Public Property RecordId As Integer
            Get
                Return _RecordId
            End Get
            Friend Set(ByVal value As Integer)
                _RecordId = value
            End Set
        End Property

        ''' <summary>
        ''' Treated as UTC; LastUsed_LocalTime converts to and from this value.
        ''' </summary>
        Private _LastUsed As Date
        Public Property LastUsed As Date
            Get
                Return _LastUsed
            End Get
            Set(ByVal value As Date)
                _LastUsed = value
            End Set
        End Property

        Private _LastUsed_LocalTime As Date
        ''' <summary>
        ''' Computed over LastUsed. Date.ToLocalTime treats an Unspecified kind as UTC, while
        ''' ToUniversalTime treats it as local, so a value with the wrong Kind is shifted by the
        ''' local offset.
        ''' </summary>
        Public Property LastUsed_LocalTime As Date
            Get
                Return LastUsed.ToLocalTime()
            End Get
            Set(ByVal value As Date)
                LastUsed = value.ToUniversalTime()
            End Set
        End Property

        Public Const EmailAddressMaxLength As Integer = 255
        Private _EmailAddress As String
        Public Property EmailAddress As String
            Get
                Return _EmailAddress
            End Get
            Set(ByVal value As String)
                _EmailAddress = value
            End Set
        End Property

        Private _DisplayName As String
        Public Property DisplayName As String
            Get
                Return _DisplayName
            End Get
            Set(ByVal value As String)
                _DisplayName = value
            End Set
        End Property

        Private _DocumentTypeId As Integer
        Public Property DocumentTypeId As Integer
            Get
                Return _DocumentTypeId
            End Get
            Set(ByVal value As Integer)
                _DocumentTypeId = value
            End Set
        End Property

        Private _IsImportAttachment As Boolean
        Public Property IsImportAttachment As Boolean
            Get
                Return _IsImportAttachment
            End Get
            Set(ByVal value As Boolean)
                _IsImportAttachment = value
            End Set
        End Property

        ''' <summary>
        ''' Values are serialized as integers (MSGFile 0, PlainText 1, ImportPdfDocument 2), so
        ''' reordering the members changes what stored XML means.
        ''' </summary>
        Enum ImportType
            MSGFile
            PlainText
            ' Further member that callers use (003: a PDF composed from an e-mail), after the last value.
            ImportPdfDocument
        End Enum

        Private _EmailImportType As ImportType
        Public Property EmailImportType As ImportType
            Get
                Return _EmailImportType
            End Get
            Set(ByVal value As ImportType)
                _EmailImportType = value
            End Set
        End Property

        ''' <summary>
        ''' The getter replaces Nothing with an empty string and keeps it, so readers and ToXml
        ''' never see Nothing.
        ''' </summary>
        Private _EmailKey As String
        Public Property EmailKey As String
            Get
                If _EmailKey Is Nothing Then
                    _EmailKey = String.Empty
                End If
                Return _EmailKey
            End Get
            Set(ByVal value As String)
                _EmailKey = value
            End Set
        End Property

        Private _DocumentId As Integer
        Public Property DocumentId As Integer
            Get
                Return _DocumentId
            End Get
            Set(ByVal value As Integer)
                _DocumentId = value
            End Set
        End Property

        ''' <summary>
        ''' Output order: scalar attributes, then PathElement children, then the attached File or
        ''' FileFolder, then userName and documentId. Finally the element is appended to
        ''' parentElement.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "emailAddress", EmailAddress)
            SetAttribute(currentElement, "recordId", RecordId)
            SetAttribute(currentElement, "tableId", TableId)
            SetAttribute(currentElement, "userId", UserId)
            SetAttribute(currentElement, "documentTypeId", DocumentTypeId)
            SetAttribute(currentElement, "isImportAttachment", IsImportAttachment)
            SetAttribute(currentElement, "emailImportType", EmailImportType)
            SetAttribute(currentElement, "emailKey", EmailKey)
            SetAttribute(currentElement, "lastUsed", LastUsed)

            If Path IsNot Nothing Then
                For Each element As PathElement In Path
                    element.ToXml(currentElement)
                Next
            End If

            ' The cast relies on TableId matching the concrete type, which each subclass's Create
            ' sets together. A DestinationLogFile whose TableId were changed to FileFolders would
            ' throw InvalidCastException here.
            If (TableId = Enums.TableId.Files) Then

                If CType(Me, DestinationLogFile).File IsNot Nothing Then
                    CType(Me, DestinationLogFile).File.ToXml(currentElement)
                End If

            ElseIf (TableId = Enums.TableId.FileFolders) Then

                If CType(Me, DestinationLogFileFolder).FileFolder IsNot Nothing Then
                    CType(Me, DestinationLogFileFolder).FileFolder.ToXml(currentElement)
                End If

            End If

            SetAttribute(currentElement, "userName", UserName)
            SetAttribute(currentElement, "documentId", DocumentId)

            parentElement.AppendChild(currentElement)

            Return currentElement

        End Function

        ''' <summary>
        ''' The tag name decides which subclass is built. The common attributes and the Path are
        ''' then read the same way for every subclass.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DestinationLog
            Dim result As DestinationLog = Nothing
            Select Case currentElement.Name
                Case GetType(DestinationLogDailyMail).Name
                    If currentElement.Name <> GetType(DestinationLogDailyMail).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DestinationLogDailyMail).Name, currentElement.Name))
                    result = New DestinationLogDailyMail(provider)
                Case GetType(DestinationLogFile).Name
                    If currentElement.Name <> GetType(DestinationLogFile).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MicrosoftOfficeProperty.CustomProperty).Name, currentElement.Name))
                    result = New DestinationLogFile(provider)
                    ' The File setter fills DisplayName from the file title, but the displayName
                    ' attribute read below overwrites it.
                    CType(result, DestinationLogFile).File = File.FromXml(provider, currentElement, "File")
                Case GetType(DestinationLogFileFolder).Name
                    If currentElement.Name <> GetType(DestinationLogFileFolder).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MicrosoftOfficeProperty.CustomProperty).Name, currentElement.Name))
                    result = New DestinationLogFileFolder(provider)
                    If currentElement.HasChildNodes Then
                        ' If several FileFolder children exist, the last one read is kept.
                        For Each node As System.Xml.XmlNode In currentElement.ChildNodes
                            If node.Name = GetType(FileFolder).Name Then
                                Dim currentChildElement As System.Xml.XmlElement = TryCast(node, System.Xml.XmlElement)
                                If currentChildElement IsNot Nothing Then
                                    CType(result, DestinationLogFileFolder).FileFolder = FileFolder.FromXml(provider, currentChildElement)
                                End If
                            End If
                        Next
                    End If
            End Select

            result.DisplayName = GetString(currentElement, "displayName")
            result.EmailAddress = GetString(currentElement, "emailAddress")
            result.RecordId = GetInteger(currentElement, "recordId")
            ' tableId and emailImportType are stored as integers and converted to their enums
            ' here.
            result.TableId = GetInteger(currentElement, "tableId")
            result.UserId = GetInteger(currentElement, "userId")
            result.DocumentTypeId = GetInteger(currentElement, "documentTypeId")
            result.IsImportAttachment = GetBoolean(currentElement, "isImportAttachment")
            result.EmailImportType = GetInteger(currentElement, "emailImportType")
            ' Attributes that may be absent are read only when present. A missing emailKey,
            ' lastUsed, userName or documentId leaves the defaults: an empty EmailKey,
            ' Date.MinValue, Nothing and 0.
            If currentElement.Attributes("emailKey") IsNot Nothing Then
                result.EmailKey = GetString(currentElement, "emailKey")
            End If

            If currentElement.Attributes("lastUsed") IsNot Nothing Then
                result.LastUsed = GetDate(currentElement, "lastUsed")
            End If

            Dim pathList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement)
            ' Any child node creates the list, even when the only child is a File or FileFolder.
            ' In that case Path becomes an empty list rather than Nothing. An element with no
            ' children at all leaves Path as Nothing.
            If currentElement.HasChildNodes Then
                pathList = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement)()
                For Each node As System.Xml.XmlNode In currentElement.ChildNodes
                    If node.Name = GetType(GartaNia.Fundamentals.Model.PathElement).Name Then
                        Dim currentChildElement As System.Xml.XmlElement = TryCast(node, System.Xml.XmlElement)
                        If currentChildElement IsNot Nothing Then
                            Dim currentPathElement As GartaNia.Fundamentals.Model.PathElement = GartaNia.Fundamentals.Model.PathElement.FromXml(provider, currentChildElement)
                            If currentPathElement IsNot Nothing Then
                                pathList.Add(currentPathElement)
                            End If
                        End If
                    End If
                Next
                result.Path = pathList
            End If

            If currentElement.Attributes("userName") IsNot Nothing Then
                result.UserName = GetString(currentElement, "userName")
            End If

            If currentElement.Attributes("documentId") IsNot Nothing Then
                result.DocumentId = GetInteger(currentElement, "documentId")
            End If

            '  Return the generated object.
            Return result
        End Function

        ''' <summary>
        ''' Lower-cases the address with the invariant culture and writes it back to the property
        ''' before storing, so the caller's object changes too. EmailAddress must not be Nothing
        ''' when this is called.
        ''' </summary>
        Public Sub Save()

            EmailAddress = EmailAddress.ToLowerInvariant()
            Provider.DestinationLog.Save(Me)

        End Sub

        ''' <summary>
        ''' Looks up a single destination for the exact address. The store receives the provider as
        ''' an argument as well.
        ''' </summary>
        Public Shared Function LoadExactMatch(provider As Provider, emailAddress As String) As DestinationLog

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Return provider.DestinationLog.LoadExactMatch(provider, emailAddress)

        End Function

        ''' <summary>
        ''' Like LoadExactMatch, but returns every entry for the address as a list.
        ''' </summary>
        Public Shared Function LoadExactMatchList(provider As Provider, emailAddress As String) As GartaNiaObjectList(Of DestinationLog)

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Return provider.DestinationLog.LoadExactMatchList(provider, emailAddress)

        End Function

        ''' <summary>
        ''' Returns the store's list of entries whose address is similar to the given one. What
        ''' counts as similar is decided by the store.
        ''' </summary>
        Public Shared Function LoadSimilarMatches(provider As Provider, emailAddress As String) As GartaNiaObjectList(Of DestinationLog)

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Return provider.DestinationLog.LoadSimilarMatches(provider, emailAddress)

        End Function

        ''' <summary>
        ''' Finds the entry with the given EmailKey, which ToXml writes as the emailKey attribute.
        ''' </summary>
        Public Shared Function LoadByEmailKey(provider As Provider, emailKey As String) As DestinationLog

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            Return provider.DestinationLog.LoadByEmailKey(emailKey)

        End Function

        ''' <summary>
        ''' Asks the store to remove the entries it considers obsolete; no instance data is
        ''' involved.
        ''' </summary>
        Public Shared Sub DeleteObsolete(provider As Provider)

            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

            provider.DestinationLog.DeleteObsolete()

        End Sub

        ''' <summary>
        ''' The override is empty. To refresh an entry, load it again through one of the shared Load
        ''' methods.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

    End Class

End Namespace
