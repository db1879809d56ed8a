' Models folders that group items into the date-range buckets named in FolderTypes, together with
' how many items each bucket holds, and turns them into label keys and XML. There are two
' variants. Each is built with a Provider and loaded in bulk through a shared LoadFolders.
' LoadFolders hands off to the provider and returns a dictionary keyed by folder type. Both
' round-trip through ToXml and FromXml, which store the type as its integer value. ArchiveFolder
' carries a single document count, while AutomaticDiscardingArchiveFolder adds file and folder
' counts and a conflicts bucket, and builds a translated display name with a count summary.
Imports GartaNia.Fundamentals.Model

Namespace Model
''' <summary>
''' Carries only a bucket type and a document count. Both display properties return label keys, not
''' translated text, so callers resolve them; the sibling class below does this with Label.GetLabel.
''' </summary>
Public Class ArchiveFolder
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Numbering starts at 1, so a freshly built folder whose FolderType was never set holds 0,
    ''' which matches no member and no case in FolderName.
    ''' </summary>
    Public Enum FolderTypes
        Today = 1
        Yesterday = 2
        ThisWeek = 3
        ThisMonth = 4
        ThisYear = 5
        LastWeek = 6
        LastMonth = 7
        LastYear = 8
        Archive = 9
    End Enum


    Public Property FolderType As FolderTypes
    Public Property DocumentCount As Integer

    ''' <summary>
    ''' Maps the bucket to a label key with a Select Case that has no Case Else. For 0, or any
    ''' integer outside 1 to 9 (possible after FromXml casts an unchecked number), subLabel is never
    ''' assigned and the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property FolderName As String
        Get
            Dim subLabel As String
            Select Case Me.FolderType
                Case FolderTypes.Archive
                    subLabel = "@RecycleBin_Arcive"
                Case FolderTypes.LastMonth
                    subLabel = "@RecycleBin_LastMonth"
                Case FolderTypes.LastWeek
                    subLabel = "@RecycleBin_LastWeek"
                Case FolderTypes.LastYear
                    subLabel = "@RecycleBin_Lastyear"
                Case FolderTypes.ThisMonth
                    subLabel = "@RecycleBin_ThisMonth"
                Case FolderTypes.ThisWeek
                    subLabel = "@RecycleBin_ThisWeek"
                Case FolderTypes.ThisYear
                    subLabel = "@RecycleBin_ThisYear"
                Case FolderTypes.Today
                    subLabel = "@RecycleBin_Today"
                Case FolderTypes.Yesterday
                    subLabel = "@RecycleBin_Yesterday"
            End Select
            Return subLabel
        End Get
    End Property

    ''' <summary>
    ''' Chooses the label key from the count: 0 gives an empty string, 1 the singular key, and
    ''' anything else the plural key, negative counts included; e.g. DocumentCount 5 gives the
    ''' plural key.
    ''' </summary>
    Public ReadOnly Property DocumentSuffix As String
        Get
            Dim suffixId As String
            Select Case Me.DocumentCount
                Case 0
                    suffixId = ""
                Case 1
                    suffixId = "@RecycleBin_Document"
                Case Else
                    suffixId = "@RecycleBin_Documents"
            End Select

            Return suffixId
        End Get
    End Property


    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider before handing off, then returns whatever the provider's
    ''' ArchiveFolder part loads, keyed by folder type.
    ''' </summary>
    Public Shared Function LoadFolders(ByVal provider As Provider) As GartaNiaDictionary(Of ArchiveFolder.FolderTypes, ArchiveFolder)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.ArchiveFolder.LoadFolders()
    End Function

    ''' <summary>
    ''' Lets the base class create the element under parentElement, then adds the type as its
    ''' integer value and the document count; both attributes are always written, even when the
    ''' count is 0.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        Me.SetAttribute(element, "folderType", CInt(Me.FolderType))
        Me.SetAttribute(element, "documentCount", Me.DocumentCount)
        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ArchiveFolder

        ' The tag must equal the class name, which is how the base ToXml names the element; any
        ' other tag throws before a folder is built.
        If currentElement.Name <> GetType(ArchiveFolder).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                         GetType(ArchiveFolder).Name,
                                                            currentElement.Name))
        End If


        Dim folder As New ArchiveFolder(provider)

        ' CType to the enum does not check the number, so an unknown integer is kept as an
        ' undefined FolderTypes value.
        folder.FolderType = CType(SerializableObject.GetInteger(currentElement, "folderType"), FolderTypes)
        folder.DocumentCount = SerializableObject.GetInteger(currentElement, "documentCount")

        Return folder
    End Function

End Class

''' <summary>
''' Variant with file, folder and document counts and an extra conflicts bucket; unlike
''' ArchiveFolder it builds a translated display name that includes a count summary.
''' </summary>
Public Class AutomaticDiscardingArchiveFolder
    Inherits GartaNiaObject
    ''' <summary>
    ''' Each count segment starts with a slash, so segments join as "/2 x/1 y" and
    ''' FolderNameInTreeAndExplorer only has to strip the first slash.
    ''' </summary>
    Private Const ChildCountPattern As String = "/{0} {1}"
    ''' <summary>
    ''' Final shape of the display name: the translated folder name followed by the joined count
    ''' summary in parentheses.
    ''' </summary>
    Private Const FolderNamePattern As String = "{0} ({1})"
    Private Const LeadChar As String = "/"
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Values 1 to 9 carry the same numbers as ArchiveFolder.FolderTypes; 10 exists only here.
    ''' </summary>
    Public Enum FolderTypes
        Today = 1
        Yesterday = 2
        ThisWeek = 3
        ThisMonth = 4
        ThisYear = 5
        LastWeek = 6
        LastMonth = 7
        LastYear = 8
        Archive = 9
        AutomaticDiscardingConflicts = 10
    End Enum


    Public Property FolderType As FolderTypes
    ''' <summary>
    ''' Counts default to 0, which is also what FromXml leaves in place when the matching attribute
    ''' is absent.
    ''' </summary>
    Public Property FileCount As Integer = 0
    Public Property FolderCount As Integer = 0
    Public Property DocumentCount As Integer = 0

    ''' <summary>
    ''' Same mapping as ArchiveFolder.FolderName plus the conflicts key. With no Case Else, an unset
    ''' type (0) or any number outside 1 to 10 returns Nothing, and FolderNameInTreeAndExplorer then
    ''' hands that Nothing to Label.GetLabel.
    ''' </summary>
    Public ReadOnly Property FolderName As String
        Get
            Dim subLabel As String
            Select Case Me.FolderType
                Case FolderTypes.Archive
                    subLabel = "@RecycleBin_Arcive"
                Case FolderTypes.LastMonth
                    subLabel = "@RecycleBin_LastMonth"
                Case FolderTypes.LastWeek
                    subLabel = "@RecycleBin_LastWeek"
                Case FolderTypes.LastYear
                    subLabel = "@RecycleBin_Lastyear"
                Case FolderTypes.ThisMonth
                    subLabel = "@RecycleBin_ThisMonth"
                Case FolderTypes.ThisWeek
                    subLabel = "@RecycleBin_ThisWeek"
                Case FolderTypes.ThisYear
                    subLabel = "@RecycleBin_ThisYear"
                Case FolderTypes.Today
                    subLabel = "@RecycleBin_Today"
                Case FolderTypes.Yesterday
                    subLabel = "@RecycleBin_Yesterday"
                Case FolderTypes.AutomaticDiscardingConflicts
                    subLabel = "@AutomaticDiscardingArchiveFolder_Conflicts"
            End Select
            Return subLabel
        End Get
    End Property


    ''' <summary>
    ''' Label key from the document count: empty for 0, singular for 1, plural otherwise. These keys
    ''' differ from the ones ArchiveFolder.DocumentSuffix returns.
    ''' </summary>
    Public ReadOnly Property DocumentSuffix As String
        Get
            Dim suffixId As String
            Select Case Me.DocumentCount
                Case 0
                    suffixId = ""
                Case 1
                    suffixId = "@document"
                Case Else
                    suffixId = "@general_documents"
            End Select

            Return suffixId
        End Get
    End Property

    ''' <summary>
    ''' Same three-way choice as DocumentSuffix, made on FolderCount.
    ''' </summary>
    Public ReadOnly Property FolderSuffix As String
        Get
            Dim suffixId As String
            Select Case Me.FolderCount
                Case 0
                    suffixId = ""
                Case 1
                    suffixId = "@general_folder"
                Case Else
                    suffixId = "@general_folders"
            End Select

            Return suffixId
        End Get
    End Property

    ''' <summary>
    ''' Same three-way choice again, made on FileCount.
    ''' </summary>
    Public ReadOnly Property FileSuffix As String
        Get
            Dim suffixId As String
            Select Case Me.FileCount
                Case 0
                    suffixId = ""
                Case 1
                    suffixId = "@General_File"
                Case Else
                    suffixId = "@Diagnostics_Files"
            End Select

            Return suffixId
        End Get
    End Property

    ''' <summary>
    ''' Starts from the translated folder name. Only when HasChildren is true does it append a
    ''' summary of the non-zero counts, in the fixed order files, folders, documents, each with its
    ''' translated suffix in lower case. Example: FileCount 2, FolderCount 0 and DocumentCount 1
    ''' build "/2 f/1 d" (f and d standing for the lowercased labels). TrimStart then drops the
    ''' leading slash, and the result is "Name (2 f/1 d)".
    ''' </summary>
    Public ReadOnly Property FolderNameInTreeAndExplorer As String
        Get
            Dim folderName As String = Label.GetLabel(Me.FolderName)
            ' HasChildren guarantees at least one segment, so the parentheses are never empty.
            If Me.HasChildren Then
                Dim childCountString As String = ""
                If Me.FileCount > 0 Then
                    ' A suffix is only fetched when its count is above 0, so the empty-key case of
                    ' the suffix properties never reaches Label.GetLabel here.
                    childCountString += String.Format(ChildCountPattern, Me.FileCount.ToString(), Label.GetLabel(Me.FileSuffix).ToLower())
                End If

                If Me.FolderCount > 0 Then
                    childCountString += String.Format(ChildCountPattern, Me.FolderCount.ToString(), Label.GetLabel(Me.FolderSuffix).ToLower())
                End If

                If Me.DocumentCount > 0 Then
                    childCountString += String.Format(ChildCountPattern, Me.DocumentCount.ToString(), Label.GetLabel(Me.DocumentSuffix).ToLower())
                End If

                ' Each segment continues with digits after its slash, so TrimStart removes exactly
                ' the single leading slash and keeps the separators between segments.
                childCountString = childCountString.TrimStart(LeadChar.ToCharArray)
                folderName = String.Format(FolderNamePattern, folderName, childCountString)
            End If
            Return folderName
        End Get
    End Property

    ''' <summary>
    ''' True when any of the three counts is above 0; negative counts are treated the same as none.
    ''' </summary>
    Public ReadOnly Property HasChildren As Boolean
        Get
            Return Me.FileCount > 0 OrElse Me.FolderCount > 0 OrElse Me.DocumentCount > 0
        End Get
    End Property

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Rejects a Nothing provider, then returns the provider's dictionary of these folders keyed by
    ''' folder type.
    ''' </summary>
    Public Shared Function LoadFolders(ByVal provider As Provider) As GartaNiaDictionary(Of AutomaticDiscardingArchiveFolder.FolderTypes, AutomaticDiscardingArchiveFolder)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.AutomaticDiscardingArchiveFolder.LoadFolders()
    End Function

    ''' <summary>
    ''' Writes the type every time but each count only when it is above 0; FromXml reads a missing
    ''' count as 0.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        Me.SetAttribute(element, "folderType", CInt(Me.FolderType))
        If Me.FileCount > 0 Then
            Me.SetAttribute(element, "fileCount", Me.FileCount)
        End If
        If Me.FolderCount > 0 Then
            Me.SetAttribute(element, "folderCount", Me.FolderCount)
        End If
        If Me.DocumentCount > 0 Then
            Me.SetAttribute(element, "documentCount", Me.DocumentCount)
        End If
        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As AutomaticDiscardingArchiveFolder

        ' The tag must equal this class's name, otherwise an ArgumentException is thrown before
        ' anything is read.
        If currentElement.Name <> GetType(AutomaticDiscardingArchiveFolder).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                         GetType(AutomaticDiscardingArchiveFolder).Name,
                                                            currentElement.Name))
        End If

        Dim folder As New AutomaticDiscardingArchiveFolder(provider)

        ' Counts are read only when their attribute exists, otherwise the default 0 stays. Because
        ' ToXml skips counts of 0 or below, e.g. a FolderCount of -1 comes back as 0.
        folder.FolderType = CType(SerializableObject.GetInteger(currentElement, "folderType"), FolderTypes)
        If currentElement.HasAttribute("fileCount") Then
            folder.FileCount = SerializableObject.GetInteger(currentElement, "fileCount")
        End If
        If currentElement.HasAttribute("folderCount") Then
            folder.FolderCount = SerializableObject.GetInteger(currentElement, "folderCount")
        End If
        If currentElement.HasAttribute("documentCount") Then
            folder.DocumentCount = SerializableObject.GetInteger(currentElement, "documentCount")
        End If

        Return folder
    End Function


End Class
End Namespace
