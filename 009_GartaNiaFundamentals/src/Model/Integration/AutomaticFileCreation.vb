' Holds one automatic file creation setting: the target archive node (NodeType plus RecordId), the
' file type, a meta field, a slash-separated archive structure such as YEAR/MONTH/DATE, and user
' and group permissions. Names for the file type and meta field, and the root folder path, are
' loaded lazily through the Provider and cleared whenever the id they depend on changes, so the
' next read fetches fresh values. Validate checks a configuration and reports every problem as
' combined ExceptionType flags. FindOrCreateArchiveStructureHierarchy always calls it first, and
' GetArchiveStructureHierarchyNames calls it when asked; both throw WrongConfigurationException on
' any flag. Loading, saving, deleting and name checks go to provider.AutomaticFileCreation, and
' ToXml/FromXml round-trip the fields as attributes.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Exceptions.AutomaticFileCreation
Imports GartaNia.Fundamentals.Model.Db
Imports GartaNia.Fundamentals.Model.Permission

Namespace Model.Integration

    Public Class AutomaticFileCreation
        Inherits GartaNiaObject

#Region "CONST"


#Region "ArchiveStructure"

        ''' <summary>
        ''' Label: YEAR/MONTH/DAY
        ''' </summary>
        Public Const ARCHIVESTRUCTURE_YEAR_MONTH_DATE As String = "YEAR/MONTH/DATE"

        ''' <summary>
        ''' Label: no structure – max 1000 cases
        ''' </summary>
        Public Const ARCHIVESTRUCTURE_NO_STRUCTURE As String = "<no structure – max 1000 cases>"
        Public Const ARCHIVESTRUCTURE_NO_STRUCTURE_LIMIT_FILES As Integer = 1000
        ''' <summary>
        ''' Names of single segments of the structure string after it is split at "/";
        ''' ArchiveStructPartConvertToEnum compares each trimmed, upper-cased segment against them.
        ''' </summary>
        Public Const ARCHIVESTRUCTURE_PART_YEAR As String = "YEAR"
        Public Const ARCHIVESTRUCTURE_PART_MONTH As String = "MONTH"
        Public Const ARCHIVESTRUCTURE_PART_DATE As String = "DATE"
#End Region


#Region "PathToRootFolder"

        ''' <summary>
        ''' Separator passed to PathToNode_DisplayAs when the PathToRootFolder getter formats the
        ''' node path for display.
        ''' </summary>
        Public Const PATH_TO_ROOT_FOLDER_DIVIDER As String = " > "

#End Region

#Region "Errors"

        Public Const ERROR_UNKNOWN As Integer = 0
        Public Const ERROR_NO_FOUND_OU As Integer = -1
        Public Const ERROR_NO_FOUND_OUFOLDER As Integer = -2
        Public Const ERROR_CANNOT_CREATE_NEW_OUFOLDER As Integer = -3

#End Region

#End Region


#Region "Enum"

        ''' <summary>
        ''' Values produced from the stored structure label by ArchiveStructConvertToEnum, which
        ''' only returns Unknown, YearMonthDate or NoStructure; the LabelAttribute keys supply the
        ''' text that ArchiveStructureDisplayName shows.
        ''' </summary>
        Public Enum ArchiveStructureType
            <LabelAttribute("@General_Unknown")> Unknown = 0
            <LabelAttribute("@General_YEAR/MONTH/DAY")> YearMonthDate = 1
            <LabelAttribute("@General_NoStructureMax1000Cases")> NoStructure = 2
            ' Further members that callers use, numbered after the last value in order of first use.
            FullStructure = 3
            ArchiveCabinetOnly = 4
        End Enum

        ''' <summary>
        ''' Kind of one "/"-separated segment of the structure; GetHierarchyItemName turns Year,
        ''' Month and Date into folder names and NoStructure into an empty name.
        ''' </summary>
        Public Enum ArchiveStructurePart
            Unknown = 0
            Year = 1
            Month = 2
            [Date] = 3
            NoStructure = 4
        End Enum

        ''' <summary>
        ''' Each value is a distinct power of two, so Validate can report several problems at once
        ''' with Or; for example, a wrong node type (4) and a file type id of 0 (64) give 68.
        ''' </summary>
        <Flags>
        Public Enum ExceptionType
            ''' <summary>Valid</summary>
            NoException = 0

            ''' <summary>Unknown Exception</summary>
            UnknownException = 1

            ''' <summary>Empty Object</summary>
            EmptyObject = 2

            ''' <summary>Wrong Node Type</summary>
            WrongNodeType = 4

            ''' <summary>Wrong Record Id</summary>
            WrongRecordId = 8

            ''' <summary>Unknown Archive Structure Type</summary>
            UnknownArchiveStructureType = 16

            ''' <summary>Unknown Archive Structure Part</summary>
            UnknownArchiveStructurePart = 32

            ''' <summary>Wrong file type Id</summary>
            WrongFileTypeId = 64

            ''' <summary>Archive Cabinet Deleted, but automatic file creation configure with this archive cabinet</summary>
            ArchiveCabinetDeleted = 128

            ''' <summary>No Access Permissions to Archive Cabinet and/or File Type</summary>
            NoAccessPermissions = 256

            ''' <summary>Archive Cabinet can not be retrieved</summary>
            ArchiveCabinetCannotbeRetrieved = 512

            ''' <summary>Corrupted Configuration</summary>
            CorruptedConfiguration = 1024

            ''' <summary>OU can not be retrieved</summary>
            OUCannotbeRetrieved = 2048

            ''' <summary>NoCreateFilePermissions</summary>
            NoCreateFilePermissions = 4096
            ' Further members that callers use, numbered after the last value in order of first use.
            NotFoundConfiguration = 8192
            NotFoundRootFolder = 16384
            RootFolder = 32768
            ArchiveStructure = 65536
            ArchiveStructureFormat = 131072
            UnknownFileType = 262144
            WrongConfiguration = 524288
            OUCannotBeLoaded = 1048576
            NotFoundLastRootFolder = 2097152
            LastRootFolderCannotBeLoaded = 4194304
            NoPermissionForOUs = 8388608
            NoPermissionForFileCreation = 16777216
            ' Further members that callers use, numbered after the last value in order of first use.
            Undefined = 33554432
        End Enum

#End Region


#Region "Convert"

        ''' <summary>
        ''' Recognises only a complete structure label. The argument is trimmed and upper-cased,
        ''' then compared with the two labels, so " year/month/date " gives YearMonthDate while
        ''' "YEAR" alone gives Unknown. The argument must not be Nothing, because Trim is called
        ''' before the emptiness check.
        ''' </summary>
        Public Shared Function ArchiveStructConvertToEnum(ByVal archiveStructure As String) As ArchiveStructureType
            If String.IsNullOrEmpty(archiveStructure.Trim()) Then
                Return ArchiveStructureType.Unknown
            End If

            Dim upperValue As String = archiveStructure.Trim().ToUpper()

            If upperValue = ARCHIVESTRUCTURE_YEAR_MONTH_DATE Then
                Return ArchiveStructureType.YearMonthDate
            ElseIf upperValue = ARCHIVESTRUCTURE_NO_STRUCTURE.ToUpper() Then
                Return ArchiveStructureType.NoStructure
            Else
                Return ArchiveStructureType.Unknown
            End If
        End Function

        ''' <summary>
        ''' Maps one segment of the structure string: "month" gives Month and "WEEK" gives Unknown.
        ''' The whole no-structure label is also accepted as a segment, because it contains no "/"
        ''' and survives the split intact. As above, Nothing is not accepted.
        ''' </summary>
        Public Shared Function ArchiveStructPartConvertToEnum(ByVal part As String) As ArchiveStructurePart
            If String.IsNullOrEmpty(part.Trim()) Then
                Return ArchiveStructurePart.Unknown
            End If

            Dim upperValue As String = part.Trim().ToUpper()

            If upperValue = ARCHIVESTRUCTURE_PART_YEAR Then
                Return ArchiveStructurePart.Year
            ElseIf upperValue = ARCHIVESTRUCTURE_PART_MONTH Then
                Return ArchiveStructurePart.Month
            ElseIf upperValue = ARCHIVESTRUCTURE_PART_DATE Then
                Return ArchiveStructurePart.Date
            ElseIf upperValue = ARCHIVESTRUCTURE_NO_STRUCTURE.ToUpper() Then
                Return ArchiveStructurePart.NoStructure
            Else
                Return ArchiveStructurePart.Unknown
            End If
        End Function

#End Region


#Region "Property"


        Private _AutomaticFileCreationId As Integer
        Public Property AutomaticFileCreationId() As Integer
            Get
                Return _AutomaticFileCreationId
            End Get
            Set(value As Integer)
                _AutomaticFileCreationId = value
            End Set
        End Property


#Region "Name"

        Public Const Name_MaxLength As Integer = 100

        Private _Name As String
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property
#End Region

#Region "FileType Id"

        Private _FileTypeId As Integer
        Public Property FileTypeId() As Integer
            Get
                Return _FileTypeId
            End Get
            Set(value As Integer)
                ' Comparing before storing lets an assignment of the same id keep the cached name
                ' and FileType object.
                Dim wasChanged As Boolean = _FileTypeId <> value

                _FileTypeId = value

                ' Clearing both caches makes the lazy FileTypeName and FileType getters load the
                ' new file type on their next read.
                If wasChanged Then
                    FileTypeName = String.Empty
                    _FileType = Nothing
                End If
            End Set
        End Property
#End Region

#Region "FileTypeName"

        Private _FileTypeName As String
        Public Property FileTypeName() As String
            Get
                ' A load happens only when the cached name is empty, so a name set explicitly (for
                ' example from XML) is returned unchanged. If FileType cannot be loaded, the empty
                ' value is returned and the next read tries again.
                If String.IsNullOrEmpty(_FileTypeName) AndAlso FileTypeId > 0 AndAlso FileType IsNot Nothing Then
                    _FileTypeName = FileType.Name
                End If
                Return _FileTypeName
            End Get
            Set(value As String)
                _FileTypeName = value
            End Set
        End Property
#End Region

#Region "FileType"

        Private _FileType As FileType
        Public ReadOnly Property FileType() As FileType
            Get
                ' The file type is loaded once per id from the Provider; ids below 1 never trigger
                ' a load, so the property then returns Nothing.
                If _FileType Is Nothing AndAlso FileTypeId >= 1 Then
                    _FileType = Model.FileType.LoadById(Provider, FileTypeId)
                End If
                Return _FileType
            End Get
        End Property
#End Region

#Region "FileType has permission"

        Private _FileTypeHasPermission As Boolean
        Public Property FileTypeHasPermission() As Boolean
            Get
                Return _FileTypeHasPermission
            End Get
            Set(value As Boolean)
                _FileTypeHasPermission = value
            End Set
        End Property
#End Region

#Region "Archive structure type"


        Public Const ArchiveStructure_MaxLength As Integer = 255

        Private _ArchiveStructure As String
        Public Property ArchiveStructure() As String
            ' The value is foreseen to store the label of the current archive structure.
            Get
                Return _ArchiveStructure
            End Get
            Set(value As String)
                _ArchiveStructure = value
            End Set
        End Property

        Public ReadOnly Property ArchiveStructureDisplayName() As String
            Get
                Dim askedType As ArchiveStructureType = ArchiveStructConvertToEnum(_ArchiveStructure)

                Return Fundamentals.EnumValueToLabel.EnumValueToString(Provider, askedType)
            End Get
        End Property

#End Region

#Region "Meta Field"

        Private _MetaFieldId As Integer
        Public Property MetaFieldId() As Integer
            Get
                Return _MetaFieldId
            End Get
            Set(value As Integer)
                ' Uses the same change check as FileTypeId: only a different id clears the cached
                ' MetaFieldName, so the getter reloads it.
                Dim wasChanged As Boolean = _MetaFieldId <> value
                _MetaFieldId = value
                If wasChanged Then
                    MetaFieldName = String.Empty
                End If

            End Set
        End Property

        Public Const MetaFieldNameMaxLength As Integer = 255

        Private _MetaFieldName As String
        Public Property MetaFieldName() As String
            Get
                ' The name is looked up through MetaForms.Field on demand; a missing field leaves
                ' it empty, so every later read retries the lookup.
                If String.IsNullOrEmpty(_MetaFieldName) AndAlso MetaFieldId > 0 Then
                    Dim theObj As MetaForms.Field = MetaForms.Field.LoadByFieldId(Provider, MetaFieldId)

                    If theObj IsNot Nothing Then
                        _MetaFieldName = theObj.Name
                    End If
                End If

                Return _MetaFieldName
            End Get
            Set(value As String)
                _MetaFieldName = value
            End Set
        End Property
#End Region

#Region "Archive Cabinet"

        Private _RecordId As Integer
        Public Property RecordId() As Integer
            Get
                Return _RecordId
            End Get
            Set(value As Integer)
                ' Changing the node id, like changing its type below, clears the cached
                ' root-folder path, which the PathToRootFolder getter then rebuilds from the new
                ' pair.
                Dim wasChanged As Boolean = _RecordId <> value

                _RecordId = value

                If wasChanged Then
                    PathToRootFolder = String.Empty
                End If
            End Set
        End Property

        Private _NodeType As NodeType
        Public Property NodeType() As NodeType
            Get
                Return _NodeType
            End Get
            Set(value As NodeType)
                Dim wasChanged As Boolean = _NodeType <> value

                _NodeType = value

                If wasChanged Then
                    PathToRootFolder = String.Empty
                End If
            End Set
        End Property

#End Region

#Region "PathToRootFolder"

        ''' <summary>
        ''' Marker values for "no root folder"; the PathToRootFolder getter builds no path for them,
        ''' because it needs NodeType above None and RecordId above -1.
        ''' </summary>
        Public Const EMPTY_ROOT_FOLDER_RECORD_ID As Integer = -1
        Public Const EMPTY_ROOT_FOLDER_NODETYPE As NodeType = NodeType.None

        Private _PathToRootFolder As String
        Public Property PathToRootFolder() As String
            Get
                ' The path is built from PathElement.GetPathString and cached; a non-empty path is
                ' reformatted by PathToNode_DisplayAs with the " > " divider. An empty result
                ' stays empty and is computed again on the next read.
                If String.IsNullOrEmpty(_PathToRootFolder) AndAlso NodeType > NodeType.None AndAlso RecordId > -1 Then
                    _PathToRootFolder = PathElement.GetPathString(Provider, RecordId, NodeType, False, False).Trim()

                    If Not String.IsNullOrEmpty(_PathToRootFolder) Then
                        _PathToRootFolder = Functions.String.PathToNode_DisplayAs(_PathToRootFolder, PATH_TO_ROOT_FOLDER_DIVIDER)
                    End If
                End If

                Return _PathToRootFolder
            End Get
            Set(value As String)
                _PathToRootFolder = value
            End Set
        End Property
#End Region

#Region "User Names"

        Private _UserNames As String
        Public Property UserNames() As String
            Get
                Return _UserNames
            End Get
            Set(value As String)
                _UserNames = value
            End Set
        End Property
#End Region

#Region "User Groups"

        Private _UserGroups As String
        Public Property UserGroups() As String
            Get
                Return _UserGroups
            End Get
            Set(value As String)
                _UserGroups = value
            End Set
        End Property
#End Region

#Region "Permission String"

        Public Property PermissionsString() As String
            Get
                ' The value is derived on every read from UserNames and UserGroups; nothing is
                ' stored for it.
                Return Functions.String.PermissionString(UserNames, UserGroups)
            End Get
            Set(value As String)
            End Set
        End Property
#End Region

#Region "AFC has Permission"
        Private _AfcHasPermission As Boolean
        Public Property AfcHasPermission() As Boolean
            Get
                Return _AfcHasPermission
            End Get
            Set(value As Boolean)
                _AfcHasPermission = value
            End Set
        End Property
#End Region

#Region "PermissionsList"

        ''' <summary>
        ''' Organizational permission holds the OU type permission
        ''' </summary>
        Private _PermissionsList As GartaNiaObjectList(Of Permission.Permission)
        Public ReadOnly Property PermissionsList() As GartaNiaObjectList(Of Permission.Permission)
            Get
                If _PermissionsList Is Nothing Then
                    ' The list is loaded on first read for this object's id under
                    ' NodeType.AutomaticFileCreation. If the id changes, for example on the first
                    ' Save, ResetPermissionList must be called so that the next read queries the
                    ' new id.
                    _PermissionsList = OrganizationalPermission.LoadByNodeIdAndType(Provider, AutomaticFileCreationId, NodeType.AutomaticFileCreation)
                End If

                Return _PermissionsList
            End Get
        End Property

        ''' <summary>
        ''' Drops the cached list so that the next PermissionsList read reloads it from the
        ''' provider.
        ''' </summary>
        Public Sub ResetPermissionList()
            _PermissionsList = Nothing
        End Sub
#End Region

#End Region


#Region "ctor"

        ''' <summary>
        ''' The constructor is Friend, so code outside this assembly gets new instances from Create
        ''' or FromXml.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Overrides"

#Region "ToXml"
        ''' <summary>
        ''' Put the object to XmlElement
        ''' </summary>
        ''' <param name="parentElement">the parent for the new XmlElement</param>
        ''' <returns>Return the XmlElement represents the object in the XmlDocument.</returns>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' ___ FILL OBJECT TAG WITH ALL DATA
            SetAttribute(currentElement, "automaticFileCreationId", AutomaticFileCreationId)
            SetAttribute(currentElement, "name", Name)
            SetAttribute(currentElement, "fileTypeId", FileTypeId)
            SetAttribute(currentElement, "fileTypeName", FileTypeName)
            SetAttribute(currentElement, "recordId", RecordId)
            SetAttribute(currentElement, "nodeType", CInt(NodeType))
            SetAttribute(currentElement, "archiveStructure", ArchiveStructure)
            SetAttribute(currentElement, "metaFieldId", MetaFieldId)
            SetAttribute(currentElement, "metaFieldName", MetaFieldName)
            SetAttribute(currentElement, "pathToRootFolder", PathToRootFolder)
            SetAttribute(currentElement, "userNames", UserNames)
            SetAttribute(currentElement, "userGroups", UserGroups)
            SetAttribute(currentElement, "fileTypeHasPermission", FileTypeHasPermission)
            SetAttribute(currentElement, "afcHasPermission", AfcHasPermission)

            Return currentElement
        End Function
#End Region

#Region "FromXml"
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AutomaticFileCreation

            ' checking element name
            If currentElement.Name <> GetType(AutomaticFileCreation).Name Then
                ' Any element not named after this class is rejected before its attributes are
                ' read.
                Throw New System.ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AutomaticFileCreation).Name, currentElement.Name))
            End If

            Dim returnValue As New AutomaticFileCreation(provider)

            ' ___ RESTORE OBJECT FROM XML ___

            returnValue.AutomaticFileCreationId = SerializableObject.GetInteger(currentElement, "automaticFileCreationId")
            returnValue.Name = SerializableObject.GetString(currentElement, "name")
            ' Ids are assigned before their dependent names. Setting FileTypeId, MetaFieldId,
            ' RecordId or NodeType clears the cached name or path, so assigning the names
            ' afterwards keeps the values stored in the XML.
            returnValue.FileTypeId = SerializableObject.GetInteger(currentElement, "fileTypeId")
            returnValue.FileTypeName = SerializableObject.GetString(currentElement, "fileTypeName")
            returnValue.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
            returnValue.NodeType = CType(SerializableObject.GetInteger(currentElement, "nodeType"), NodeType)
            returnValue.ArchiveStructure = SerializableObject.GetString(currentElement, "archiveStructure")
            returnValue.MetaFieldId = SerializableObject.GetInteger(currentElement, "metaFieldId")
            returnValue.MetaFieldName = SerializableObject.GetString(currentElement, "metaFieldName")
            returnValue.PathToRootFolder = SerializableObject.GetString(currentElement, "pathToRootFolder")
            returnValue.UserNames = SerializableObject.GetString(currentElement, "userNames")
            returnValue.UserGroups = SerializableObject.GetString(currentElement, "userGroups")
            returnValue.FileTypeHasPermission = SerializableObject.GetBoolean(currentElement, "fileTypeHasPermission")
            returnValue.AfcHasPermission = SerializableObject.GetBoolean(currentElement, "afcHasPermission")

            Return returnValue
        End Function
#End Region

#End Region


#Region "Load"

        Public Shared Function LoadById(ByVal provider As Provider, ByVal automaticFileCreationId As Integer) As AutomaticFileCreation
            CheckProvider(provider, "LoadById")
            Return provider.AutomaticFileCreation.LoadById(automaticFileCreationId)
        End Function

        Public Shared Function LoadByName(ByVal provider As Provider, ByVal name As String) As AutomaticFileCreation
            CheckProvider(provider, "LoadById")

            ' A Nothing or empty name returns Nothing without querying the provider.
            If String.IsNullOrEmpty(name) Then
                Return Nothing
            End If

            Return provider.AutomaticFileCreation.LoadByName(name)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of AutomaticFileCreation)
            CheckProvider(provider, "LoadAll")
            Return provider.AutomaticFileCreation.LoadAll
        End Function

#End Region

#Region "Save"

        Public Function Save() As Integer
            ' The id returned by the provider is written straight to the field, so a new object
            ' carries its id after the first Save. The cached PermissionsList is not reset here.
            _AutomaticFileCreationId = Provider.AutomaticFileCreation.Save(Me)
            Return AutomaticFileCreationId
        End Function
#End Region

#Region "Delete"

        Public Sub Delete()
            ' Uses the object's own Provider and its current id; the shared overload below does
            ' the same for a bare id and also checks the provider.
            Provider.AutomaticFileCreation.Delete(AutomaticFileCreationId)
        End Sub

        Public Shared Sub Delete(ByVal provider As Provider, ByVal automaticFileCreationId As Integer)
            CheckProvider(provider, "Delete")
            provider.AutomaticFileCreation.Delete(automaticFileCreationId)
        End Sub
#End Region

#Region "Check"

        Public Shared Function CheckName(ByVal provider As Provider, ByVal automaticFileCreationId As Integer, ByVal name As String) As Boolean
            CheckProvider(provider, "CheckName")
            Return provider.AutomaticFileCreation.CheckName(automaticFileCreationId, name)
        End Function

        Public Shared Function InUse(ByVal provider As Provider, ByVal automaticFileCreationId As Integer) As Boolean
            CheckProvider(provider, "InUse")
            Return provider.AutomaticFileCreation.InUse(automaticFileCreationId)
        End Function
#End Region

#Region "FindOrCreateArchiveStructureHierarchy"

        ''' <summary>
        ''' Validate runs first, and any flag leads to WrongConfigurationException carrying the
        ''' flags and the unknown segments. Only a valid configuration reaches the provider passed
        ''' in, not the object's own Provider, which receives this object and supplies the integer
        ''' result.
        ''' </summary>
        Public Function FindOrCreateArchiveStructureHierarchy(ByVal provider As Provider) As Integer
            CheckProvider(provider, "FindOrCreateArchiveStructureHierarchy")

            Dim unknownParts As String = String.Empty
            Dim innerException As System.Exception = Nothing

            Dim validateResult As ExceptionType = Validate(Me, unknownParts, innerException)

            If validateResult <> ExceptionType.NoException Then
                ' The caught inner exception is attached only when UnknownException is the sole
                ' flag; combined flags are thrown without it.
                If validateResult = ExceptionType.UnknownException Then
                    Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", validateResult, unknownParts, innerException)
                Else
                    Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", validateResult, unknownParts)
                End If
            End If

            Return provider.AutomaticFileCreation.FindOrCreateArchiveStructureHierarchy(Me)
        End Function

#End Region

#Region "Create"

        ''' <summary>
        ''' Guard shared by the public entry points; nameOfMethod only identifies the caller in the
        ''' exception.
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider, ByVal nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub

        ''' <summary>
        ''' Returns a blank, unsaved instance: its id is 0 and it has no file type or structure
        ''' until they are set and Save is called.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As AutomaticFileCreation
            CheckProvider(provider, "Create")

            Return New AutomaticFileCreation(provider)
        End Function

#End Region

#Region "Reload"

        Public Overrides Sub Reload()

        End Sub

#End Region

#Region "Validate"
        ''' <summary>
        ''' Collects every problem it finds instead of stopping at the first: each check Ors its
        ''' flag into the result, and NoException (0) means valid. unknownParts receives the
        ''' unrecognised segments joined by ", ", and innerException receives any exception caught.
        ''' Example: an ArchiveCabinet node, record 5, file type 2 and structure "YEAR/WEEK" give
        ''' UnknownException (the whole label is unknown) plus UnknownArchiveStructurePart, with
        ''' unknownParts = "WEEK".
        ''' </summary>
        Public Shared Function Validate(ByVal afc As AutomaticFileCreation, ByRef unknownParts As String, ByRef innerException As System.Exception) As ExceptionType
            Dim retVal As ExceptionType = ExceptionType.NoException

            Try
                ' A missing object is reported on its own, because none of its fields can be read.
                If afc Is Nothing Then

                    retVal = ExceptionType.EmptyObject
                    Return retVal
                End If

                Dim tmpNodeType As NodeType = afc.NodeType
                Dim tmpRecordId As Integer = afc.RecordId

                ' Only confidential archives and archive cabinets are accepted as the target node.
                If Not (tmpNodeType = NodeType.ConfidentialArchive Or tmpNodeType = NodeType.ArchiveCabinet) Then
                    retVal = retVal Or ExceptionType.WrongNodeType
                End If

                If tmpRecordId < 1 Then
                    retVal = retVal Or ExceptionType.WrongRecordId
                End If

                If afc.FileTypeId <= 0 Then
                    retVal = retVal Or ExceptionType.WrongFileTypeId
                End If

                ' An empty structure ends validation here, so the segment checks are skipped. A
                ' Nothing structure makes Trim throw, and the Catch below sets the same
                ' UnknownException flag.
                If String.IsNullOrEmpty(afc.ArchiveStructure.Trim()) Then
                    retVal = retVal Or ExceptionType.UnknownException
                    Return retVal
                End If

                Dim tmpArchiveStructureType As ArchiveStructureType = AutomaticFileCreation.ArchiveStructConvertToEnum(afc.ArchiveStructure.Trim())

                If tmpArchiveStructureType = ArchiveStructureType.Unknown Then
                    retVal = retVal Or ExceptionType.UnknownException
                End If

                ' Every segment is checked even when the whole label has already failed, so that
                ' unknownParts can name the offending segments.
                Dim tmpArchiveStructureParts() As String = afc.ArchiveStructure.Trim().Split("/"c)

                Dim thereIsUnknownPart As Boolean = False

                For Each part As String In tmpArchiveStructureParts
                    Dim tmpArchiveStructPart As ArchiveStructurePart = ArchiveStructPartConvertToEnum(part)
                    If tmpArchiveStructPart = ArchiveStructurePart.Unknown Then
                        ' Each name is appended with a trailing separator, which is cut off after
                        ' the loop; "YEAR/WEEK/DAYS" ends as "WEEK, DAYS".
                        unknownParts &= part & ", "
                        thereIsUnknownPart = True
                    End If
                Next

                If thereIsUnknownPart Then
                    If unknownParts.EndsWith(", ") Then
                        unknownParts = unknownParts.Substring(0, unknownParts.Length - ", ".Length)
                    End If

                    retVal = retVal Or ExceptionType.UnknownArchiveStructurePart
                End If

            Catch ex As System.Exception
                ' Any exception becomes the UnknownException flag, keeping the flags set before
                ' it, and is handed back through innerException instead of being rethrown.
                innerException = ex
                retVal = retVal Or ExceptionType.UnknownException
            End Try

            Return retVal
        End Function

#End Region

#Region "GetArchiveStructureHierarchyNames"

        ''' <summary>
        ''' Produces folder names for today's date from the structure, in segment order; with
        ''' needValidate False, Validate is not called and only GetHierarchyItemName's own checks
        ''' apply. For "YEAR/MONTH/DATE" the list has three entries: the year number, the month as
        ''' two digits plus its full name, and the day as two digits plus the weekday name, in the
        ''' culture of adminLanguage. A NoStructure configuration gives an empty list.
        ''' </summary>
        Public Shared Function GetArchiveStructureHierarchyNames(afc As AutomaticFileCreation, adminLanguage As Languages, needValidate As Boolean) As List(Of String)
            If needValidate Then
                Dim unknownParts As String = String.Empty
                Dim innerException As System.Exception = Nothing

                Dim validateResult As ExceptionType = Validate(afc, unknownParts, innerException)

                If validateResult <> ExceptionType.NoException Then
                    If validateResult = ExceptionType.UnknownException Then
                        Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", validateResult, unknownParts, innerException)
                    Else
                        Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", validateResult, unknownParts)
                    End If
                End If

            End If

            Dim arcDatesParts As String() = afc.ArchiveStructure.Trim().Split("/"c)

            If arcDatesParts Is Nothing OrElse arcDatesParts.Length = 0 Then
                Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", ExceptionType.UnknownArchiveStructureType, String.Empty)
            End If

            ' The culture name follows the administrator language and sets the language of the
            ' month and weekday names.
            Dim cultureName As String = Functions.String.GetCultureNameByLanguage(adminLanguage)

            Dim archiveDatesHierarchyItemNames As New List(Of String)()

            For Each part As String In arcDatesParts
                Dim hierarchyName As String = GetHierarchyItemName(part, cultureName)

                ' Empty names are left out; only the NoStructure segment produces one.
                If Not String.IsNullOrEmpty(hierarchyName) Then
                    archiveDatesHierarchyItemNames.Add(hierarchyName)
                End If
            Next

            Return archiveDatesHierarchyItemNames
        End Function

        ''' <summary>
        ''' Turns one segment into a folder name and throws WrongConfigurationException for an empty
        ''' or unknown segment, so "YEAR//MONTH" fails on its empty middle segment.
        ''' </summary>
        Private Shared Function GetHierarchyItemName(part As String, cultureName As String) As String
            If String.IsNullOrEmpty(part.Trim()) Then
                Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", ExceptionType.UnknownArchiveStructureType, String.Empty)
            End If

            Dim partType As ArchiveStructurePart = ArchiveStructPartConvertToEnum(part)

            If partType = ArchiveStructurePart.Unknown Then
                Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", ExceptionType.UnknownArchiveStructurePart, part)
            End If

            ' Names are based on the local date at the moment of the call, so calls on different
            ' days produce different names.
            Dim dateNow As System.DateTime = System.DateTime.Today

            Dim itemName As String = String.Empty

            Select Case partType
                Case ArchiveStructurePart.Year
                    itemName = dateNow.Year.ToString()
                Case ArchiveStructurePart.Month, ArchiveStructurePart.Date

                    ' The CultureInfo constructor throws for a culture name the platform does not
                    ' know.
                    Dim cultureInfo As New System.Globalization.CultureInfo(cultureName)

                    Select Case partType
                        Case ArchiveStructurePart.Month
                            ' Month gives the two-digit month number, a space and the full month
                            ' name in that culture; for the third month in an English culture that
                            ' is "03 March".
                            itemName = dateNow.ToString("MM", cultureInfo) & " " & dateNow.ToString("MMMM", cultureInfo)
                        Case ArchiveStructurePart.Date
                            ' Date gives the two-digit day of the month and the full weekday name,
                            ' such as "07 Friday" in an English culture.
                            itemName = dateNow.ToString("dd", cultureInfo) & " " & dateNow.ToString("dddd", cultureInfo)
                    End Select

                Case ArchiveStructurePart.NoStructure
                    itemName = String.Empty
            End Select

            ' Guards against an empty name for any segment other than NoStructure, whose empty
            ' name is expected and filtered out by the caller.
            If String.IsNullOrEmpty(itemName.Trim) And partType <> ArchiveStructurePart.NoStructure Then
                Throw New WrongConfigurationException("@FileCreation_CorruptedConfiguration", ExceptionType.UnknownArchiveStructurePart, part)
            End If

            Return itemName.Trim()
        End Function

#End Region

    End Class

End Namespace
