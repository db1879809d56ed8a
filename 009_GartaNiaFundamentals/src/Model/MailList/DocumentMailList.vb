' Represents one document's mail-list record: a sender, a list of typed address parts (attention,
' copy-to, department), flags saying which of those are mandatory, and a large set of document
' metadata copied alongside it. Instances come from Create, from the XML readers that all end in
' GetDocumentMailListFromXml, or from the provider's load methods. The part helpers all read the
' same lazily created DocumentMailListParts list and filter it by PartMailListType. FillXmlElement
' writes attributes under the same names GetDocumentMailListFromXml reads, so the two must be
' changed together. Loading, saving and deleting are passed on to provider.DocumentMailList, and
' IsUserPresentInAddresses matches a user id against the parts.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems

Namespace Model.MailList

''' <summary>
''' Mail-list data for a single document, tied to a Provider through the GartaNiaObject base; the
''' provider is used for persistence, part XML and group membership checks.
''' </summary>
Public Class DocumentMailList
Inherits GartaNiaObject

    Private _DocumentId As Integer
    Private _MailListTypeId As Integer
    ''' <summary>
    ''' Length limit for Sender, published as a constant for callers; the Sender setter itself
    ''' stores a value of any length.
    ''' </summary>
    Public Const Sender_MaxLength As Integer = 50
    Private _Sender As String
    ''' <summary>
    ''' Created on first read by the DocumentMailListParts getter, so code that goes through the
    ''' property never sees Nothing even when no parts were loaded.
    ''' </summary>
    Private _DocumentMailListParts As GartaNiaObjectList(Of DocumentMailListPart)
    ' Needed when sending an e-mail with need.
    Private _Title As String
    Private _Extension As String
    ''' <summary>
    ''' Created_LocalTime treats this value as UTC, converting it to local time on read and back to
    ''' UTC on write.
    ''' </summary>
    Private _Created As Date
    Private _DocumentTypeName As String
    Private _CaseNumber As String
    Private _CaseTitle As String
    Private _Number As String
    Private _Description As String
    Private _ResponsibleUserName As String
    Private _HasNotes As Boolean
    Private _FileId As Integer
    ''' <summary>
    ''' Backslash-separated path, split into segments by OUTreePathParts; the setter trims
    ''' surrounding white space before storing.
    ''' </summary>
    Private _OUTreePath As String
    Private _StatusId As Integer
    Private _Status As String
    ''' <summary>
    ''' Read from XML as an integer attribute and cast to the enum without a range check.
    ''' </summary>
    Private _Type As Enums.DocumentType
    Private _Locked As Boolean
    Private _ParentFileIsLocked As Boolean
    Private _AttachmentsNumber As Integer
    Private _MajorVersion As Integer
    Private _MinorVersion As Integer
    Private _CustomData As String
    Private _LastEdited As Date
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As String
    Private _Properties_LastEdited As Date
    Private _Properties_LastEditedBy As Integer
    Private _Properties_LastEditedBy_Name As String
    Private _Published As Date
    Private _PublishedBy As Integer
    Private _PublishedBy_Name As String
    Private _RefNodeId As Integer
    Private _NodeType As NodeType
    Private _CheckOutPath As String
    Private _CheckOutTo As Integer
    Private _DocumentStoreId As Integer
    Private _Deleted As Boolean
    Private _Name As String
    Private _DocumentTypeId As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As String
    Private _Summary As String
    Private _IdentityValue As String
    Private _PermissionRootRecordId As Integer
    Private _PermissionRootTableId As Integer
    Private _PermissionDisconnected As Boolean

    ''' <summary>
    ''' Not written by FillXmlElement nor read by GetDocumentMailListFromXml, so it is not carried
    ''' in the XML form of this object.
    ''' </summary>
    Private _FileSize As Long

    Private _SendNotificationEmail As Boolean

    Private _IsSenderMandatory As Boolean
    Private _IsAttentionMandatory As Boolean
    Private _IsCopyToMandatory As Boolean
    Private _IsDepartmentMandatory As Boolean

    ''' <summary>
    ''' Friend so that outside code builds instances through Create or the XML factories, which
    ''' check the provider first.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
        ' These string fields start as empty strings so their getters return "" rather than
        ' Nothing on a new instance; fields not listed here stay Nothing until set.
        _Sender = ""
        _Title = ""
        _Extension = ""
        _CaseTitle = ""
        _HasNotes = Nothing 'em...need to know that the note system will always read from HasNotes, so do no assign NOT NULL to the HasNotes column...
        _OUTreePath = String.Empty
        ' Set through the properties; the counters start at 0, and XML reading relies on
        ' AttachmentsNumber already being 0 when the aN attribute is absent.
        AttachmentsNumber = 0
        MajorVersion = 0
        MinorVersion = 0

        ' All four mandatory flags default to False; the XML reader only overwrites them when the
        ' matching attribute is present.
        IsSenderMandatory = False
        IsAttentionMandatory = False
        IsCopyToMandatory = False
        IsDepartmentMandatory = False

    End Sub

    Public Overrides Sub Reload()
    End Sub

    Public Property DocumentId() As Integer
        Get
            Return _DocumentId
        End Get
        Set(value As Integer)
            _DocumentId = value
        End Set
    End Property

    Public Property MailListTypeId() As Integer
        Get
            Return _MailListTypeId
        End Get
        Set(value As Integer)
            _MailListTypeId = value
        End Set
    End Property

    Public Property Sender() As String
        Get
            Return _Sender
        End Get
        Set(value As String)
            _Sender = value
        End Set
    End Property

    ''' <summary>
    ''' Lazily creates an empty list so callers can iterate or Add without a null check; the helpers
    ''' below depend on this.
    ''' </summary>
    Public Property DocumentMailListParts() As GartaNiaObjectList(Of DocumentMailListPart)
        Get
            If _DocumentMailListParts Is Nothing Then
                _DocumentMailListParts = New GartaNiaObjectList(Of DocumentMailListPart)()
            End If
            Return _DocumentMailListParts
        End Get
        Set(value As GartaNiaObjectList(Of DocumentMailListPart))
            ' The loop tallies attention and department parts from the incoming list; the tallies
            ' stay local to this setter.
            If value IsNot Nothing AndAlso value.Count > 0 Then
                Dim attentionCount As Integer = 0
                Dim departmentCount As Integer = 0
                ' Iterate through the parts and update counts
                For Each part As DocumentMailListPart In value
                    Select Case part.PartMailListType
                        Case PartMailListType.Attention
                            attentionCount += 1
                        Case PartMailListType.Department
                            departmentCount += 1
                        Case Else
                            ' We do not count other part types
                    End Select
                Next
            End If
            ' The given list is stored as is, including Nothing; in that case the next read of the
            ' getter replaces it with a new empty list.
            _DocumentMailListParts = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh dictionary on every read, keyed by document id, part type, part table id and
    ''' part record id, so two parts are only the same entry when all four values match.
    ''' </summary>
    Public ReadOnly Property GetMailListPartsDictionary() As GartaNiaDictionary(Of DocumentMailListPart.PartKey, DocumentMailListPart)
        Get
            Dim parts As New GartaNiaDictionary(Of DocumentMailListPart.PartKey, DocumentMailListPart)
            ' The getter never returns Nothing, so when no parts exist the loop simply runs zero
            ' times and an empty dictionary is returned.
            If DocumentMailListParts IsNot Nothing Then
                For Each part As DocumentMailListPart In DocumentMailListParts
                    Dim currentPart As DocumentMailListPart = part
                    parts.Add(New DocumentMailListPart.PartKey(currentPart.DocumentId, currentPart.PartMailListType, currentPart.PartTableId, currentPart.PartRecordId), part)
                Next
            End If
            Return parts
        End Get
    End Property

    ''' <summary>
    ''' Returns the first Attention part in list order, or Nothing when the list is empty or holds
    ''' no Attention part; any later Attention parts are not reported.
    ''' </summary>
    Public ReadOnly Property GetAttentionPart() As DocumentMailListPart
        Get
            If DocumentMailListParts Is Nothing OrElse DocumentMailListParts.Count = 0 Then Return Nothing
            For Each part As DocumentMailListPart In DocumentMailListParts
                If part.PartMailListType = PartMailListType.Attention Then
                    Return part
                End If
            Next
            Return Nothing
        End Get
    End Property

    ' Returns empty string if there are no attention parts.
    Public ReadOnly Property AttentionDisplayName() As String
        Get
            ' Reads the first Attention part through GetAttentionPart, so with two Attention parts
            ' only the first one's DisplayName is shown.
            Dim attentionPart As DocumentMailListPart = GetAttentionPart
            If attentionPart IsNot Nothing Then
                Return attentionPart.DisplayName
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Collects every CopyTo part in list order into a new list; returns Nothing, not an empty
    ''' list, when there are none, so callers must test for Nothing.
    ''' </summary>
    Public ReadOnly Property GetCopyToParts() As GartaNiaObjectList(Of DocumentMailListPart)
        Get
            If DocumentMailListParts Is Nothing OrElse DocumentMailListParts.Count = 0 Then Return Nothing
            Dim parts As New GartaNiaObjectList(Of DocumentMailListPart)
            For Each part As DocumentMailListPart In DocumentMailListParts
                If part.PartMailListType = PartMailListType.CopyTo Then
                    parts.Add(part)
                End If
            Next
            ' Converts an empty result into Nothing, matching the early return above for an empty
            ' parts list.
            If parts.Count > 0 Then Return parts
            Return Nothing
        End Get
    End Property

    ''' <param name="dividerOfNames">", " as default value to separate multiple names.</param>
    ''' <returns>Returns empty string if there are no copy to parts.</returns>
    Public ReadOnly Property CopyToDisplayName(dividerOfNames As String) As String
        Get
            ' GetCopyToParts yields Nothing or a non-empty list, so the Count test is only a
            ' second guard.
            Dim copyToNames As GartaNiaObjectList(Of DocumentMailListPart) = GetCopyToParts
            If copyToNames IsNot Nothing AndAlso copyToNames.Count > 0 Then
                Dim sb As New System.Text.StringBuilder
                ' A Nothing divider falls back to ", ", matching the documented default; an empty
                ' string is kept and joins names with no separator.
                If dividerOfNames Is Nothing Then
                    dividerOfNames = ", "
                End If
                ' Each name is appended followed by the divider; for parts named X and Y with ", "
                ' this builds "X, Y, " before the trailing divider is cut off.
                For Each part As DocumentMailListPart In copyToNames
                    sb.Append(part.DisplayName & dividerOfNames)
                Next
                ' Removes exactly one trailing divider, turning "X, Y, " into "X, Y"; with an
                ' empty divider EndsWith is true but the length shrinks by zero.
                If sb.ToString.EndsWith(dividerOfNames) Then
                    sb.Length -= dividerOfNames.Length
                End If
                Return sb.ToString
            End If
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Same first-match search as GetAttentionPart, but for the Department type; returns Nothing
    ''' when no Department part exists.
    ''' </summary>
    Public ReadOnly Property GetDepartmentPart() As DocumentMailListPart
        Get
            If DocumentMailListParts Is Nothing OrElse DocumentMailListParts.Count = 0 Then Return Nothing
            For Each part As DocumentMailListPart In DocumentMailListParts
                If part.PartMailListType = PartMailListType.Department Then
                    Return part
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <returns>Returns empty string if there is no department part.</returns>
    Public ReadOnly Property DepartmentDisplayName() As String
        Get
            ' Shows only the first Department part's DisplayName, falling back to an empty string
            ' as documented.
            Dim departmentPart As DocumentMailListPart = GetDepartmentPart
            If departmentPart IsNot Nothing Then
                Return departmentPart.DisplayName
            End If
            Return String.Empty
        End Get
    End Property

    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property

    Public Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(value As String)
            _Extension = value
        End Set
    End Property

    Public Property Created() As Date
        Get
            Return _Created
        End Get
        Set(value As Date)
            _Created = value
        End Set
    End Property

    ''' <summary>
    ''' View of Created in the machine's local time zone; the stored value remains UTC.
    ''' </summary>
    Public Property Created_LocalTime() As Date
        Get
            ' For example, with a local offset of +2 hours a stored 10:00 UTC is returned as
            ' 12:00.
            Return Created.ToLocalTime
        End Get
        Set(value As Date)
            ' Converted back to UTC before storing, so setting 12:00 local at +2 hours stores
            ' 10:00 in Created.
            Created = value.ToUniversalTime
        End Set
    End Property

    Public Property DocumentTypeName() As String
        Get
            Return _DocumentTypeName
        End Get
        Set(value As String)
            _DocumentTypeName = value
        End Set
    End Property

    Public Property CaseNumber() As String
        Get
            ' Nothing is reported as "", so callers and the XML writer get an empty string rather
            ' than a null reference.
            If (_CaseNumber Is Nothing) Then
                Return ""
            Else
                Return _CaseNumber
            End If
        End Get
        Set(value As String)
            _CaseNumber = value
        End Set
    End Property

    Public Property CaseTitle() As String
        Get
            Return _CaseTitle
        End Get
        Set(value As String)
            _CaseTitle = value
        End Set
    End Property

    Public Property Number() As String
        Get
            ' Same Nothing-to-empty rule as CaseNumber.
            If (_Number Is Nothing) Then
                Return ""
            Else
                Return _Number
            End If
        End Get
        Set(value As String)
            _Number = value
        End Set
    End Property

    Public Property Description() As String
        Get
            ' Same Nothing-to-empty rule as CaseNumber and Number.
            If (_Description Is Nothing) Then
                Return ""
            End If
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property ResponsibleUserName() As String
        Get
            Return _ResponsibleUserName
        End Get
        Set(value As String)
            _ResponsibleUserName = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field starts as False, because assigning Nothing to a Boolean in VB gives False.
    ''' </summary>
    Public Property HasNotes() As Boolean
        Get
            Return _HasNotes
        End Get
        Set(value As Boolean)
            _HasNotes = value
        End Set
    End Property

    Public Property FileId() As Integer
        Get
            Return _FileId
        End Get
        Set(value As Integer)
            _FileId = value
        End Set
    End Property

    Public Property OUTreePath() As String
        Get
            Return _OUTreePath
        End Get
        Set(value As String)
            ' Trim is called on the incoming value, so assigning Nothing raises a
            ' NullReferenceException instead of storing Nothing.
            _OUTreePath = value.Trim()
        End Set
    End Property

    ''' <returns>Returns <see cref="Nothing" /> in case there is no O part.</returns>
    Public ReadOnly Property OUTreePathParts() As List(Of String)
        Get
            ' A null or empty path gives Nothing rather than an empty list.
            If String.IsNullOrEmpty(OUTreePath) Then Return Nothing
            ' In VB "\\" is two literal backslashes: a doubled backslash is a literal backslash
            ' inside a segment, so it is swapped for a placeholder before splitting on single
            ' backslashes. For example "A\\\B" becomes "A#^)*#+\B", which splits to "A#^)*#+" and
            ' "B".
            Dim nodeParts() As String = OUTreePath.Replace("\\", "#^)*#+").Split("\"c)
            Dim nodePartsList As List(Of String) = Nothing
            ' Split always returns at least one element, so this test passes whenever the path was
            ' non-empty.
            If nodeParts.Length > 0 Then
                Dim i As Integer
                For i = 0 To nodeParts.Length - 1
                    ' Puts the escaped backslash back into each segment, so the example above
                    ' yields "A\" and "B"; empty segments, such as one from a leading backslash,
                    ' are kept as empty strings.
                    If Not String.IsNullOrEmpty(nodeParts(i)) Then
                        nodeParts(i) = nodeParts(i).Replace("#^)*#+", "\")
                    End If
                Next
                ' The list keeps every segment in order, empty ones included, so a path "\A" gives
                ' two entries, "" and "A".
                nodePartsList = New List(Of String)
                nodePartsList.AddRange(nodeParts)
            End If
            Return nodePartsList
        End Get
    End Property

    Public Property StatusId() As Integer
        Get
            Return _StatusId
        End Get
        Set(value As Integer)
            _StatusId = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(value As String)
            _Status = value
        End Set
    End Property

    Public Property Type() As Enums.DocumentType
        Get
            Return _Type
        End Get
        Set(value As Enums.DocumentType)
            _Type = value
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return _Locked
        End Get
        Set(value As Boolean)
            _Locked = value
        End Set
    End Property

    Public Property ParentFileIsLocked() As Boolean
        Get
            Return _ParentFileIsLocked
        End Get
        Set(value As Boolean)
            _ParentFileIsLocked = value
        End Set
    End Property

    ''' <summary>
    ''' Default Zero.
    ''' </summary>
    Public Property AttachmentsNumber() As Integer
        Get
            Return _AttachmentsNumber
        End Get
        Set(value As Integer)
            _AttachmentsNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Default value = 0.
    ''' </summary>
    Public Property MajorVersion() As Integer
        Get
            Return _MajorVersion
        End Get
        Set(value As Integer)
            _MajorVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Default value = 0.
    ''' </summary>
    Public Property MinorVersion() As Integer
        Get
            Return _MinorVersion
        End Get
        Set(value As Integer)
            _MinorVersion = value
        End Set
    End Property

    Public Property CustomData() As String
        Get
            Return _CustomData
        End Get
        Set(value As String)
            _CustomData = value
        End Set
    End Property

    Public Property LastEdited() As Date
        Get
            Return _LastEdited
        End Get
        Set(value As Date)
            _LastEdited = value
        End Set
    End Property

    Public Property LastEditedBy() As Integer
        Get
            Return _LastEditedBy
        End Get
        Set(value As Integer)
            _LastEditedBy = value
        End Set
    End Property

    Public Property LastEditedBy_Name() As String
        Get
            Return _LastEditedBy_Name
        End Get
        Set(value As String)
            _LastEditedBy_Name = value
        End Set
    End Property

    Public Property Properties_LastEdited() As Date
        Get
            Return _Properties_LastEdited
        End Get
        Set(value As Date)
            _Properties_LastEdited = value
        End Set
    End Property

    Public Property Properties_LastEditedBy() As Integer
        Get
            Return _Properties_LastEditedBy
        End Get
        Set(value As Integer)
            _Properties_LastEditedBy = value
        End Set
    End Property

    Public Property Properties_LastEditedBy_Name() As String
        Get
            Return _Properties_LastEditedBy_Name
        End Get
        Set(value As String)
            _Properties_LastEditedBy_Name = value
        End Set
    End Property

    Public Property Published() As Date
        Get
            Return _Published
        End Get
        Set(value As Date)
            _Published = value
        End Set
    End Property

    Public Property PublishedBy() As Integer
        Get
            Return _PublishedBy
        End Get
        Set(value As Integer)
            _PublishedBy = value
        End Set
    End Property

    Public Property PublishedBy_Name() As String
        Get
            Return _PublishedBy_Name
        End Get
        Set(value As String)
            _PublishedBy_Name = value
        End Set
    End Property

    Public Property RefNodeId() As Integer
        Get
            Return _RefNodeId
        End Get
        Set(value As Integer)
            _RefNodeId = value
        End Set
    End Property

    Public Property NodeType() As NodeType
        Get
            Return _NodeType
        End Get
        Set(value As NodeType)
            _NodeType = value
        End Set
    End Property

    Public Property CheckOutPath() As String
        Get
            Return _CheckOutPath
        End Get
        Set(value As String)
            _CheckOutPath = value
        End Set
    End Property

    Public Property CheckOutTo() As Integer
        Get
            Return _CheckOutTo
        End Get
        Set(value As Integer)
            _CheckOutTo = value
        End Set
    End Property

    Public Property DocumentStoreId() As Integer
        Get
            Return _DocumentStoreId
        End Get
        Set(value As Integer)
            _DocumentStoreId = value
        End Set
    End Property

    Public Property Deleted() As Boolean
        Get
            Return _Deleted
        End Get
        Set(value As Boolean)
            _Deleted = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property DocumentTypeId() As Integer
        Get
            Return _DocumentTypeId
        End Get
        Set(value As Integer)
            _DocumentTypeId = value
        End Set
    End Property

    Public Property CreatedBy() As Integer
        Get
            Return _CreatedBy
        End Get
        Set(value As Integer)
            _CreatedBy = value
        End Set
    End Property

    Public Property CreatedBy_Name() As String
        Get
            Return _CreatedBy_Name
        End Get
        Set(value As String)
            _CreatedBy_Name = value
        End Set
    End Property

    Public Property Summary() As String
        Get
            Return _Summary
        End Get
        Set(value As String)
            _Summary = value
        End Set
    End Property

    Public Property IdentityValue() As String
        Get
            Return _IdentityValue
        End Get
        Set(value As String)
            _IdentityValue = value
        End Set
    End Property

    Public Property PermissionRootRecordId() As Integer
        Get
            Return _PermissionRootRecordId
        End Get
        Set(value As Integer)
            _PermissionRootRecordId = value
        End Set
    End Property

    Public Property PermissionRootTableId() As Integer
        Get
            Return _PermissionRootTableId
        End Get
        Set(value As Integer)
            _PermissionRootTableId = value
        End Set
    End Property

    Public Property PermissionDisconnected() As Boolean
        Get
            Return _PermissionDisconnected
        End Get
        Set(value As Boolean)
            _PermissionDisconnected = value
        End Set
    End Property

    Public Property FileSize() As Long
        Get
            Return _FileSize
        End Get
        Set(value As Long)
            _FileSize = value
        End Set
    End Property

    Public Property SendNotificationEmail() As Boolean
        Get
            Return _SendNotificationEmail
        End Get
        Set(value As Boolean)
            _SendNotificationEmail = value
        End Set
    End Property

    Public Property IsSenderMandatory() As Boolean
        Get
            Return _IsSenderMandatory
        End Get
        Set(value As Boolean)
            _IsSenderMandatory = value
        End Set
    End Property

    Public Property IsAttentionMandatory() As Boolean
        Get
            Return _IsAttentionMandatory
        End Get
        Set(value As Boolean)
            _IsAttentionMandatory = value
        End Set
    End Property

    Public Property IsCopyToMandatory() As Boolean
        Get
            Return _IsCopyToMandatory
        End Get
        Set(value As Boolean)
            _IsCopyToMandatory = value
        End Set
    End Property

    Public Property IsDepartmentMandatory() As Boolean
        Get
            Return _IsDepartmentMandatory
        End Get
        Set(value As Boolean)
            _IsDepartmentMandatory = value
        End Set
    End Property

#Region "Factory methods"

    ''' <summary>
    ''' Checks the provider before calling the Friend constructor; the new object holds only the
    ''' constructor's defaults.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As DocumentMailList
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        Return New DocumentMailList(provider)
    End Function

    ''' <summary>
    ''' Reads an element that must itself be named after this class; a mismatched tag raises
    ''' ArgumentException with the expected and actual names.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentMailList
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        ' The check compares against the type's short name "DocumentMailList", the same name the
        ' base class's ToXml is expected to produce for this type.
        If Not currentElement.Name = GetType(DocumentMailList).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentMailList).Name, currentElement.Name))
        End If
        Return GetDocumentMailListFromXml(provider, currentElement)
    End Function

    ''' <summary>
    ''' Finds a child of parentElement by element name and reads it; returns Nothing when the parent
    ''' has no children or no child element has that name.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As DocumentMailList
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        ' A parent with no child nodes ends the search at once with Nothing.
        If Not parentElement.HasChildNodes Then
            Return Nothing
        End If
        ' Only direct children are examined, and the first element with a matching name is used;
        ' any later matches are ignored.
        For Each objectNode As Xml.XmlNode In parentElement.ChildNodes
            If objectNode.Name = name Then
                ' The TryCast skips a matching node that is not an XmlElement, and the search
                ' continues with the next child.
                Dim objectElement As System.Xml.XmlElement = TryCast(objectNode, System.Xml.XmlElement)
                If objectElement IsNot Nothing Then
                    Return GetDocumentMailListFromXml(provider, objectElement)
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Public entry point that builds the object from attributes without checking the element name
    ''' or the provider; the guarded FromXml overloads call it after their checks.
    ''' </summary>
    Public Shared Function GetDocumentMailListFromXml(provider As Provider, xmlElement As System.Xml.XmlElement) As DocumentMailList
        ' Built with the constructor first, so any optional attribute that is absent leaves that
        ' constructor default in place.
        Dim documentMailList As DocumentMailList = New DocumentMailList(provider)
        With documentMailList
            .DocumentId = SerializableObject.GetInteger(xmlElement, "documentId")
            .MailListTypeId = SerializableObject.GetInteger(xmlElement, "mailListTypeId")
            .Sender = SerializableObject.GetString(xmlElement, "sender")
            ' Parts are read from the child named "documentMailListParts" through the provider's
            ' part component, so a Nothing provider fails here with a NullReferenceException.
            .DocumentMailListParts = GartaNiaObjectList(Of DocumentMailListPart).FromXml(provider.DocumentMailListPart, xmlElement, "documentMailListParts")
            .Title = SerializableObject.GetString(xmlElement, "title")
            .Created = SerializableObject.GetDate(xmlElement, "created")
            .DocumentTypeName = SerializableObject.GetString(xmlElement, "documentTypeName")
            .Number = SerializableObject.GetString(xmlElement, "number")
            .ResponsibleUserName = SerializableObject.GetString(xmlElement, "responsibleUserName")
            .HasNotes = SerializableObject.GetBoolean(xmlElement, "hasNotes")
            .SendNotificationEmail = SerializableObject.GetBoolean(xmlElement, "sendNotificationEmail")
            .FileId = SerializableObject.GetInteger(xmlElement, "fileId")
            .OUTreePath = SerializableObject.GetString(xmlElement, "oUTreePath")
            .Extension = SerializableObject.GetString(xmlElement, "extension")
            ' From here the attributes are optional: each is read only when present, so XML
            ' written before these attributes existed still loads, with the field at 0 or False.
            If xmlElement.Attributes("statusId") IsNot Nothing Then .StatusId = SerializableObject.GetInteger(xmlElement, "statusId")
            If xmlElement.Attributes("type") IsNot Nothing Then .Type = DirectCast(SerializableObject.GetInteger(xmlElement, "type"), Enums.DocumentType)
            If xmlElement.Attributes("isSenderMandatory") IsNot Nothing Then .IsSenderMandatory = SerializableObject.GetBoolean(xmlElement, "isSenderMandatory")
            If xmlElement.Attributes("isAttentionMandatory") IsNot Nothing Then .IsAttentionMandatory = SerializableObject.GetBoolean(xmlElement, "isAttentionMandatory")
            If xmlElement.Attributes("isCopyToMandatory") IsNot Nothing Then .IsCopyToMandatory = SerializableObject.GetBoolean(xmlElement, "isCopyToMandatory")
            If xmlElement.Attributes("isDepartmentMandatory") IsNot Nothing Then .IsDepartmentMandatory = SerializableObject.GetBoolean(xmlElement, "isDepartmentMandatory")
            If xmlElement.Attributes("locked") IsNot Nothing Then .Locked = SerializableObject.GetBoolean(xmlElement, "locked")
            If xmlElement.Attributes("parentfileislocked") IsNot Nothing Then .ParentFileIsLocked = SerializableObject.GetBoolean(xmlElement, "parentfileislocked")
            ' FillXmlElement writes aN only when AttachmentsNumber is above 0, so an absent
            ' attribute means 0, already set in the constructor.
            If xmlElement.HasAttribute("aN") Then
                .AttachmentsNumber = SerializableObject.GetInteger(xmlElement, "aN")
            End If
            .CustomData = SerializableObject.GetString(xmlElement, "customData")
            .LastEdited = SerializableObject.GetDate(xmlElement, "lastEdited")
            .LastEditedBy = SerializableObject.GetInteger(xmlElement, "lastEditedBy")
            .LastEditedBy_Name = SerializableObject.GetString(xmlElement, "lastEditedByName")
            .Properties_LastEdited = SerializableObject.GetDate(xmlElement, "propertiesLastEdited")
            .Properties_LastEditedBy = SerializableObject.GetInteger(xmlElement, "propertiesLastEditedBy")
            .Properties_LastEditedBy_Name = SerializableObject.GetString(xmlElement, "propertiesLastEditedByName")
            .Published = SerializableObject.GetDate(xmlElement, "published")
            .PublishedBy = SerializableObject.GetInteger(xmlElement, "publishedBy")
            .PublishedBy_Name = SerializableObject.GetString(xmlElement, "publishedByName")
            .RefNodeId = SerializableObject.GetInteger(xmlElement, "refNodeId")
            ' The integer attribute is cast to NodeType without checking that the value is a
            ' defined member.
            .NodeType = DirectCast(SerializableObject.GetInteger(xmlElement, "nodeType"), NodeType)
            .CheckOutPath = SerializableObject.GetString(xmlElement, "checkOutPath")
            .CheckOutTo = SerializableObject.GetInteger(xmlElement, "checkOutTo")
            .DocumentStoreId = SerializableObject.GetInteger(xmlElement, "documentStoreId")
            .Deleted = SerializableObject.GetBoolean(xmlElement, "deleted")
            .Name = SerializableObject.GetString(xmlElement, "name")
            .DocumentTypeId = SerializableObject.GetInteger(xmlElement, "documentTypeId")
            .CreatedBy = SerializableObject.GetInteger(xmlElement, "createdById")
            .CreatedBy_Name = SerializableObject.GetString(xmlElement, "createdByName")
            .Summary = SerializableObject.GetString(xmlElement, "summary")
            .IdentityValue = SerializableObject.GetString(xmlElement, "identityValue")
            ' Strings read here go through setters with no null handling, but CaseNumber and
            ' Description turn a stored Nothing into "" when read back.
            .CaseNumber = SerializableObject.GetString(xmlElement, "caseNumber")
            .CaseTitle = SerializableObject.GetString(xmlElement, "caseTitle")
            .Description = SerializableObject.GetString(xmlElement, "description")
            .PermissionRootRecordId = SerializableObject.GetInteger(xmlElement, "permissionRootRecordId")
            .PermissionRootTableId = SerializableObject.GetInteger(xmlElement, "permissionRootTableId")
            .PermissionDisconnected = SerializableObject.GetBoolean(xmlElement, "permissionDisconnected")
        End With
        Return documentMailList
    End Function

#End Region

#Region "Xml"

    ''' <summary>
    ''' Lets the base class create the element for this object, then adds this class's attributes
    ''' and child parts to it.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        FillXmlElement(currentElement)
        Return currentElement
    End Function

    ''' <summary>
    ''' Writes this object as a new child element with a caller-chosen tag; FromXml with the same
    ''' parent and name reads it back.
    ''' </summary>
    Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
        ' The element is created in the parent's owning document, which is required before
        ' AppendChild accepts it.
        Dim xmlElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
        FillXmlElement(xmlElement)
        parentElement.AppendChild(xmlElement)
    End Sub

    ''' <summary>
    ''' Attribute names here must stay in step with those read in GetDocumentMailListFromXml; for
    ''' example CreatedBy is written as "createdById" and ParentFileIsLocked as the all-lowercase
    ''' "parentfileislocked".
    ''' </summary>
    Private Overloads Sub FillXmlElement(ByRef xmlElement As System.Xml.XmlElement)
        SetAttribute(xmlElement, "documentId", DocumentId)
        SetAttribute(xmlElement, "mailListTypeId", MailListTypeId)
        SetAttribute(xmlElement, "sender", Sender)
        ' The parts child element is written only when at least one part exists.
        If DocumentMailListParts IsNot Nothing AndAlso DocumentMailListParts.Count > 0 Then
            DocumentMailListParts.ToXml(xmlElement, "documentMailListParts")
        End If
        ' Needed when sending an e-mail.
        SetAttribute(xmlElement, "title", Title)
        SetAttribute(xmlElement, "created", Created)
        SetAttribute(xmlElement, "documentTypeName", DocumentTypeName)
        SetAttribute(xmlElement, "number", Number)
        SetAttribute(xmlElement, "responsibleUserName", ResponsibleUserName)
        SetAttribute(xmlElement, "hasNotes", HasNotes)
        SetAttribute(xmlElement, "sendNotificationEmail", SendNotificationEmail)
        SetAttribute(xmlElement, "fileId", FileId)
        SetAttribute(xmlElement, "oUTreePath", OUTreePath)
        SetAttribute(xmlElement, "extension", Extension)
        SetAttribute(xmlElement, "statusId", StatusId)
        SetAttribute(xmlElement, "type", Type)
        SetAttribute(xmlElement, "locked", Locked)
        SetAttribute(xmlElement, "parentfileislocked", ParentFileIsLocked)
        ' Added to only get it on getDocumetns(nodeId), which is used by the client repository mode to add child documents.
        ' This may be needed elsewhere. If so just remove this if, and add field if needed.
        If AttachmentsNumber > 0 Then
            SetAttribute(xmlElement, "aN", AttachmentsNumber)
        End If

        ' Always written, so XML produced here always carries the mandatory flags that the reader
        ' treats as optional.
        SetAttribute(xmlElement, "isSenderMandatory", IsSenderMandatory)
        SetAttribute(xmlElement, "isAttentionMandatory", IsAttentionMandatory)
        SetAttribute(xmlElement, "isCopyToMandatory", IsCopyToMandatory)
        SetAttribute(xmlElement, "isDepartmentMandatory", IsDepartmentMandatory)

        SetAttribute(xmlElement, "customData", CustomData)
        SetAttribute(xmlElement, "lastEdited", LastEdited)
        SetAttribute(xmlElement, "lastEditedBy", LastEditedBy)
        SetAttribute(xmlElement, "lastEditedByName", LastEditedBy_Name)
        SetAttribute(xmlElement, "propertiesLastEdited", Properties_LastEdited)
        SetAttribute(xmlElement, "propertiesLastEditedBy", Properties_LastEditedBy)
        SetAttribute(xmlElement, "propertiesLastEditedByName", Properties_LastEditedBy_Name)
        SetAttribute(xmlElement, "published", Published)
        SetAttribute(xmlElement, "publishedBy", PublishedBy)
        SetAttribute(xmlElement, "publishedByName", PublishedBy_Name)
        SetAttribute(xmlElement, "refNodeId", RefNodeId)
        SetAttribute(xmlElement, "nodeType", NodeType)
        SetAttribute(xmlElement, "checkOutPath", CheckOutPath)
        SetAttribute(xmlElement, "checkOutTo", CheckOutTo)
        SetAttribute(xmlElement, "documentStoreId", DocumentStoreId)
        SetAttribute(xmlElement, "deleted", Deleted)
        SetAttribute(xmlElement, "name", Name)
        SetAttribute(xmlElement, "documentTypeId", DocumentTypeId)
        ' Dates and Booleans are passed to the inherited SetAttribute overloads, whose format must
        ' match what SerializableObject.GetDate and GetBoolean parse on reading.
        SetAttribute(xmlElement, "createdById", CreatedBy)
        SetAttribute(xmlElement, "createdByName", CreatedBy_Name)
        SetAttribute(xmlElement, "summary", Summary)
        SetAttribute(xmlElement, "identityValue", IdentityValue)
        SetAttribute(xmlElement, "caseNumber", CaseNumber)
        SetAttribute(xmlElement, "caseTitle", CaseTitle)
        SetAttribute(xmlElement, "description", Description)
        SetAttribute(xmlElement, "permissionRootRecordId", PermissionRootRecordId)
        SetAttribute(xmlElement, "permissionRootTableId", PermissionRootTableId)
        SetAttribute(xmlElement, "permissionDisconnected", PermissionDisconnected)
    End Sub

#End Region

    ''' <summary>
    ''' A documentId of 0 or less returns Nothing before the provider is checked, so such a call
    ''' never throws even when provider is Nothing.
    ''' </summary>
    Public Shared Function LoadByDocumentId(provider As Provider, documentId As Integer) As DocumentMailList
        If documentId <= 0 Then Return Nothing
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.DocumentMailList.LoadByDocumentId(documentId)
    End Function

    ''' <summary>
    ''' Forwards all search arguments unchanged to the provider, and returns HierarchyItem entries
    ''' rather than DocumentMailList objects.
    ''' </summary>
    Public Shared Function LoadBySearchArgs(provider As Provider, dateFrom As Date, dateTo As Date, mailListTypeId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.DocumentMailList.LoadBySearchArgs(dateFrom, dateTo, mailListTypeId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName)
    End Function

    ''' <summary>
    ''' Saves through the Provider this instance was built with, passing itself to
    ''' provider.DocumentMailList.Save.
    ''' </summary>
    Public Function Save() As Integer
        Me.Provider.DocumentMailList.Save(Me)
    End Function

    ''' <summary>
    ''' Deletes by document id through the provider, without needing a loaded instance.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, documentId As Integer)
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        provider.DocumentMailList.Delete(documentId)
    End Sub

    ''' <summary>
    ''' Tells whether userId appears among the parts: department parts count when the user belongs
    ''' to that group or one of its subgroups, and every other part type counts when its record id
    ''' equals the user id.
    ''' </summary>
    Public Function IsUserPresentInAddresses(provider As Provider, userId As Integer) As Boolean
        ' Returning Nothing from a Boolean function gives False, so an object with no parts yields
        ' False, and does so before the provider is checked.
        If DocumentMailListParts Is Nothing OrElse DocumentMailListParts.Count = 0 Then Return Nothing
        If (provider Is Nothing) Then
            Throw New ArgumentNullException("provider")
        End If
        ' Parts are checked in list order and the first match returns True; for example with parts
        ' Department 7 and CopyTo 12 and userId 12, group 7 is checked first, then the CopyTo
        ' record 12 matches.
        For Each part As DocumentMailListPart In DocumentMailListParts
            ' For department parts PartRecordId is passed to the group check as the group's id
            ' rather than compared with the user id.
            If part.PartMailListType = PartMailListType.Department Then
                If Not Users.Group.CheckUserIsMemberGoupOrSubGroup(provider, userId, part.PartRecordId) Then
                    Continue For
                End If
                Return True
            Else
                ' Non-department parts hold the user id directly in PartRecordId, so a plain
                ' equality decides the match.
                If part.PartRecordId = userId Then
                    Return True
                End If
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Copies this object and gives the copy its own list of cloned parts, so adding, removing or
    ''' changing parts on the copy leaves the original untouched.
    ''' </summary>
    Public Overloads Function Clone() As DocumentMailList
        Dim parts As New GartaNiaObjectList(Of DocumentMailListPart)
        ' The getter guarantees a list, so with no parts the loop runs zero times and the copy
        ' gets an empty list.
        For Each part As DocumentMailListPart In DocumentMailListParts
            parts.Add(part.Clone())
        Next
        ' Field values other than the parts come from the base class Clone, cast back to this
        ' type.
        Dim newDocumentMailList As DocumentMailList = DirectCast(MyBase.Clone, DocumentMailList)
        ' Replacing the parts list after the base clone is what separates the copy's parts from
        ' the original's.
        newDocumentMailList.DocumentMailListParts = parts
        Return newDocumentMailList
    End Function

End Class

End Namespace
