' Holds one agenda item in the flat shape used when agenda documents are merged, and defines an
' ordering rule for such items. Instances carry no provider of their own. The Shared Load methods
' check the provider and pass the query to its AgendaItemForMerge member, and
' ConvertFromAgendaItem builds one from a full AgendaItem. ToXml and FromXml are a matched pair
' that write and read the same attribute names on one element, so a new property must be added to
' both or it is lost on a round trip. AgendaItemForMergeComparer orders lists of these items by
' type, then Sorting, then Title.
Imports Gartania.CommonEnums.Enums.Agenda
Imports Gartania.StringHelperFunctions
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.Agenda
    Public Class AgendaItemForMerge : Inherits GartaNiaObject
        Private _AgendaItemId As Integer
        Private _FileNumber As String = String.Empty
        Private _DocumentId As Integer
        Private _FileId As Integer
        Private _AgendaItemType As Enums.AgendaItemType

        ''' <summary>
        ''' Starts as NotLocked. ConvertFromAgendaItem and FromXml both overwrite it.
        ''' </summary>
        Private _LockedType As Enums.AgendaLockedType = Enums.AgendaLockedType.NotLocked
        ''' <summary>
        ''' Free text kept apart from LockedType. Nothing in this class derives it from the enum,
        ''' and ToXml writes it only when it is non-empty.
        ''' </summary>
        Private _LockedTypeParsedString As String = String.Empty

        ''' <summary>
        ''' Computed on each read from the current LockedType through EnumValueToLabel. It is not
        ''' stored or serialized, unlike LockedTypeParsedString.
        ''' </summary>
        Public ReadOnly Property LockedTypeString As String
            Get
                Return EnumValueToLabel.EnumValueToString(LockedType)
            End Get
        End Property

        Private _Title As String = String.Empty
        Private _Extension As String = String.Empty
        Private _DocumentFullPath As String = String.Empty
        Private _DecisionFullPath As String = String.Empty
        Private _DocumentNumber As String = String.Empty
        Private _ClosedTitle As String = String.Empty
        Private _Description As String = String.Empty
        Private _Responsible As Integer

        Private _DecisionId As Integer
        Private _Sorting As Integer
        Private _IndexNumber As Integer

        ''' <summary>
        ''' Stays Nothing until the Attachments getter first runs and creates the list.
        ''' </summary>
        Private _Attachments As GartaNiaObjectList(Of AgendaAttachmentForMerge)
        ''' <summary>
        ''' Annotated and Notes live in memory only. ToXml and FromXml skip them, and
        ''' ConvertFromAgendaItem does not set them either.
        ''' </summary>
        Private _Annotated As Boolean
        Private _Notes As Integer
        Private _PageBreak As Boolean

        ''' <summary>
        ''' Passes Nothing as the provider to the base class, so an instance cannot reach a data
        ''' provider by itself. Loading goes through the Shared methods, which take the provider as
        ''' an argument.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Property AgendaItemId As Integer
            Get
                Return _AgendaItemId
            End Get
            Set(value As Integer)
                _AgendaItemId = value
            End Set
        End Property

        Public Property FileNumber As String
            Get
                Return _FileNumber
            End Get
            Set(value As String)
                _FileNumber = value
            End Set
        End Property

        Public Property DocumentId As Integer
            Get
                Return _DocumentId
            End Get
            Set(value As Integer)
                _DocumentId = value
            End Set
        End Property

        Public Property FileId As Integer
            Get
                Return _FileId
            End Get
            Set(value As Integer)
                _FileId = value
            End Set
        End Property

        Public Property AgendaItemType As Enums.AgendaItemType
            Get
                Return _AgendaItemType
            End Get
            Set(value As Enums.AgendaItemType)
                _AgendaItemType = value
            End Set
        End Property

        Public Property LockedType As Enums.AgendaLockedType
            Get
                Return _LockedType
            End Get
            Set(value As Enums.AgendaLockedType)
                _LockedType = value
            End Set
        End Property

        Public Property LockedTypeParsedString As String
            Get
                Return _LockedTypeParsedString
            End Get
            Set(value As String)
                _LockedTypeParsedString = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return _Title
            End Get
            Set(value As String)
                _Title = value
            End Set
        End Property

        Public Property Extension As String
            Get
                Return _Extension
            End Get
            Set(value As String)
                _Extension = value
            End Set
        End Property

        Public Property DocumentFullPath As String
            Get
                Return _DocumentFullPath
            End Get
            Set(value As String)
                _DocumentFullPath = value
            End Set
        End Property

        Public Property DecisionFullPath As String
            Get
                Return _DecisionFullPath
            End Get
            Set(value As String)
                _DecisionFullPath = value
            End Set
        End Property

        Public Property DocumentNumber As String
            Get
                Return _DocumentNumber
            End Get
            Set(value As String)
                _DocumentNumber = value
            End Set
        End Property

        Public Property ClosedTitle As String
            Get
                Return _ClosedTitle
            End Get
            Set(value As String)
                _ClosedTitle = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(value As String)
                _Description = value
            End Set
        End Property

        Public Property Responsible As Integer
            Get
                Return _Responsible
            End Get
            Set(value As Integer)
                _Responsible = value
            End Set
        End Property

        Private _ResponsibleUserName As String = String.Empty
        Private _ResponsibleUserAccount As String = String.Empty
        Private _ResponsibleUserInitails As String = String.Empty
        ''' <summary>
        ''' Brugeren kan være slettet.
        ''' </summary>
        Public Property ResponsibleUserName As String
            Get
                ' Turns a Nothing that came through the setter or from ConvertFromAgendaItem into
                ' an empty string. Readers such as ToXml therefore always get a string for
                ' responsibleUserName.
                If _ResponsibleUserName Is Nothing Then
                    _ResponsibleUserName = String.Empty
                End If
                Return _ResponsibleUserName
            End Get
            Set(value As String)
                _ResponsibleUserName = value
            End Set
        End Property

        Public Property ResponsibleUserAccount As String
            Get
                ' Same normalization as ResponsibleUserName. ToXml then leaves out the attribute
                ' when the result is empty.
                If _ResponsibleUserAccount Is Nothing Then
                    _ResponsibleUserAccount = String.Empty
                End If
                Return _ResponsibleUserAccount
            End Get
            Set(value As String)
                _ResponsibleUserAccount = value
            End Set
        End Property

        Public Property ResponsibleUserInitails As String
            Get
                ' Same normalization again. An empty result means ToXml writes no
                ' responsibleUserInitails attribute.
                If _ResponsibleUserInitails Is Nothing Then
                    _ResponsibleUserInitails = String.Empty
                End If

                Return _ResponsibleUserInitails
            End Get
            Set(value As String)
                _ResponsibleUserInitails = value
            End Set
        End Property

        Public Property DecisionId As Integer
            Get
                Return _DecisionId
            End Get
            Set(value As Integer)
                _DecisionId = value
            End Set
        End Property

        Public Property Sorting As Integer
            Get
                Return _Sorting
            End Get
            Set(value As Integer)
                _Sorting = value
            End Set
        End Property

        Public Property IndexNumber As Integer
            Get
                Return _IndexNumber
            End Get
            Set(value As Integer)
                _IndexNumber = value
            End Set
        End Property

        Public Property Attachments As GartaNiaObjectList(Of AgendaAttachmentForMerge)
            Get
                ' Creates an empty list on first read, so this getter never returns Nothing, even
                ' after the setter has been given Nothing. FromXml and ConvertFromAgendaItem can
                ' therefore leave it alone for items without attachments.
                If _Attachments Is Nothing Then
                    _Attachments = New GartaNiaObjectList(Of AgendaAttachmentForMerge)()
                End If
                Return _Attachments
            End Get
            Set(value As GartaNiaObjectList(Of AgendaAttachmentForMerge))
                _Attachments = value
            End Set
        End Property

        Public Property Annotated As Boolean
            Get
                Return _Annotated
            End Get
            Set(value As Boolean)
                _Annotated = value
            End Set
        End Property

        Public Property Notes As Integer
            Get
                Return _Notes
            End Get
            Set(value As Integer)
                _Notes = value
            End Set
        End Property

        Public Property PageBreak As Boolean
            Get
                Return _PageBreak
            End Get
            Set(value As Boolean)
                _PageBreak = value
            End Set
        End Property


        ''' <summary>
        ''' Writes every property except Annotated and Notes as attributes on the element created by
        ''' the base ToXml. Integers, enums (as their Integer values) and a few strings are always
        ''' written. The paths, Description, account, initials, ClosedTitle, attachments and
        ''' LockedTypeParsedString are written only when non-empty. FromXml mirrors this by testing
        ''' for each of those attributes before reading it.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "agendaItemId", AgendaItemId)
            SetAttribute(currentElement, "fileNumber", FileNumber)
            SetAttribute(currentElement, "documentId", DocumentId)
            SetAttribute(currentElement, "fileId", FileId)
            SetAttribute(currentElement, "agendaItemType", CInt(AgendaItemType))
            SetAttribute(currentElement, "lockedType", CInt(LockedType))
            ' Title, the responsible user's name and the other free-text values go through
            ' RemoveIllegalXMLChars. FileNumber, Extension and DocumentNumber are written as they
            ' are.
            SetAttribute(currentElement, "title", StringHelperFunctions.String.RemoveIllegalXMLChars(Title))
            SetAttribute(currentElement, "extension", Extension)

            ' Both paths use Note.XMLEncode rather than RemoveIllegalXMLChars, so FromXml can
            ' restore them with Note.XMLDecode.
            If Not String.IsNullOrEmpty(DocumentFullPath) Then
                SetAttribute(currentElement, "documentFullPath", GartaNia.Fundamentals.Model.Providers.Database.Note.XMLEncode(DocumentFullPath))
            End If

            If Not String.IsNullOrEmpty(DecisionFullPath) Then
                SetAttribute(currentElement, "decisionFullPath", GartaNia.Fundamentals.Model.Providers.Database.Note.XMLEncode(DecisionFullPath))
            End If

            SetAttribute(currentElement, "documentNumber", DocumentNumber)
            If Not String.IsNullOrEmpty(Description) Then
                SetAttribute(currentElement, "description", StringHelperFunctions.String.RemoveIllegalXMLChars(Description))
            End If

            SetAttribute(currentElement, "responsible", Responsible)
            SetAttribute(currentElement, "responsibleUserName", StringHelperFunctions.String.RemoveIllegalXMLChars(ResponsibleUserName))
            If Not String.IsNullOrEmpty(ResponsibleUserAccount) Then
                SetAttribute(currentElement, "responsibleUserAccount", StringHelperFunctions.String.RemoveIllegalXMLChars(ResponsibleUserAccount))
            End If

            If Not String.IsNullOrEmpty(ResponsibleUserInitails) Then
                SetAttribute(currentElement, "responsibleUserInitails", StringHelperFunctions.String.RemoveIllegalXMLChars(ResponsibleUserInitails))
            End If

            SetAttribute(currentElement, "decisionId", DecisionId)
            SetAttribute(currentElement, "indexNumber", IndexNumber)
            SetAttribute(currentElement, "sorting", Sorting)
            If Not String.IsNullOrEmpty(ClosedTitle) Then
                SetAttribute(currentElement, "closedTitle", StringHelperFunctions.String.RemoveIllegalXMLChars(ClosedTitle))
            End If

            ' Do not store annotated or notes at this level
            ' since they are stored on the corresponding 
            ' document item in the document node.

            If (Attachments IsNot Nothing) Then
                ' The getter has already created the list, so the count decides. An empty list
                ' produces no attachmentsString attribute.
                If (Attachments.Count > 0) Then
                    ' The whole attachment list becomes one XML string held in a single attribute.
                    ' FromXml parses it back with FromXmlString.
                    Dim attachmentsString = Attachments.ToXmlString()
                    SetAttribute(currentElement, "attachmentsString", attachmentsString)
                End If
            End If

            If Not String.IsNullOrEmpty(LockedTypeParsedString) Then
                SetAttribute(currentElement, "lockedTypeParsedString", StringHelperFunctions.String.RemoveIllegalXMLChars(LockedTypeParsedString))
            End If

            ' Always written, but FromXml reads it only when present, so an element without
            ' pageBreak yields False.
            SetAttribute(currentElement, "pageBreak", PageBreak)

            Return currentElement
        End Function

        ''' <summary>
        ''' Builds a new item from attributes in the layout ToXml writes. Required attributes are
        ''' read directly. Optional ones are read only when present, so a missing attribute leaves
        ''' the constructor default: an empty string, 0, False or an empty attachment list. Unlike
        ''' AgendaItemHistory.FromXml, the element's name is not checked.
        ''' </summary>
        Public Shared Function FromXml(currentElement As XmlElement) As AgendaItemForMerge
            Dim agendaItem = New AgendaItemForMerge()
            With agendaItem
                .AgendaItemId = GetInteger(currentElement, "agendaItemId")
                .FileNumber = GetString(currentElement, "fileNumber")
                .DocumentId = GetInteger(currentElement, "documentId")
                ' An element without fileId gives FileId = 0.
                If (currentElement.Attributes("fileId") IsNot Nothing) Then
                    .FileId = GetInteger(currentElement, "fileId")
                End If
                ' The Integer read here is converted implicitly to the enum, so any Integer is
                ' accepted, including values with no named member.
                .AgendaItemType = GetInteger(currentElement, "agendaItemType")
                .LockedType = GetInteger(currentElement, "lockedType")

                .Title = GetString(currentElement, "title")
                .Extension = GetString(currentElement, "extension")

                ' Note.XMLDecode reverses the Note.XMLEncode applied in ToXml. Values cleaned with
                ' RemoveIllegalXMLChars are read back exactly as stored, with no matching reverse
                ' step.
                If (currentElement.Attributes("documentFullPath") IsNot Nothing) Then
                    .DocumentFullPath = GetString(currentElement, "documentFullPath")

                    ' Decode XML
                    .DocumentFullPath = GartaNia.Fundamentals.Model.Providers.Database.Note.XMLDecode(.DocumentFullPath)
                End If

                If (currentElement.Attributes("decisionFullPath") IsNot Nothing) Then
                    .DecisionFullPath = GetString(currentElement, "decisionFullPath")

                    .DecisionFullPath = GartaNia.Fundamentals.Model.Providers.Database.Note.XMLDecode(.DecisionFullPath)
                End If

                .DocumentNumber = GetString(currentElement, "documentNumber")
                If (currentElement.Attributes("description") IsNot Nothing) Then
                    .Description = GetString(currentElement, "description")
                End If

                .Responsible = GetInteger(currentElement, "responsible")
                .ResponsibleUserName = GetString(currentElement, "responsibleUserName")
                If (currentElement.Attributes("responsibleUserAccount") IsNot Nothing) Then
                    .ResponsibleUserAccount = GetString(currentElement, "responsibleUserAccount")
                End If

                If (currentElement.Attributes("responsibleUserInitails") IsNot Nothing) Then
                    .ResponsibleUserInitails = GetString(currentElement, "responsibleUserInitails")
                End If

                .DecisionId = GetInteger(currentElement, "decisionId")
                .IndexNumber = GetInteger(currentElement, "indexNumber")
                .Sorting = GetInteger(currentElement, "sorting")
                If (currentElement.Attributes("closedTitle") IsNot Nothing) Then
                    .ClosedTitle = GetString(currentElement, "closedTitle")
                End If

                ' Do not store annotated or notes at this level
                ' since they are stored on the corresponding 
                ' document item in the document node.
                If (currentElement.Attributes("lockedTypeParsedString") IsNot Nothing) Then
                    .LockedTypeParsedString = GetString(currentElement, "lockedTypeParsedString")
                End If

                If (currentElement.Attributes("attachmentsString") IsNot Nothing) Then
                    Dim attachmentsString = GetString(currentElement, "attachmentsString")
                    ' Replaces the lazily created empty list with the list parsed from the nested
                    ' XML string.
                    .Attachments = GartaNiaObjectList(Of AgendaAttachmentForMerge).FromXmlString(attachmentsString)
                End If

                If (currentElement.Attributes("pageBreak") IsNot Nothing) Then
                    .PageBreak = GetBoolean(currentElement, "pageBreak")
                End If

            End With
            Return agendaItem
        End Function

        ''' <summary>
        ''' Returns Nothing for a Nothing input. Only the listed properties come from the
        ''' AgendaItem. FileNumber, FileId, Extension, both paths, DocumentNumber, IndexNumber,
        ''' attachments, PageBreak and LockedTypeParsedString keep their defaults, so a caller that
        ''' needs them must set them afterwards.
        ''' </summary>
        Public Shared Function ConvertFromAgendaItem(agendaItem As AgendaItem) As AgendaItemForMerge
            If (agendaItem Is Nothing) Then
                Return Nothing
            End If
            Return New AgendaItemForMerge() With {
                .AgendaItemId = agendaItem.AgendaItemId,
                .DocumentId = agendaItem.DocumentId,
                .AgendaItemType = agendaItem.AgendaItemType,
                .LockedType = agendaItem.LockedType,
                .Title = agendaItem.Title,
                .Description = agendaItem.Description,
                .Responsible = agendaItem.Responsible,
                .ResponsibleUserName = agendaItem.ResponsibleUserName,
                .ResponsibleUserInitails = agendaItem.ResponsibleUserInitails,
                .ResponsibleUserAccount = agendaItem.ResponsibleUserAccount,
                .DecisionId = agendaItem.DecisionId,
                .Sorting = agendaItem.Sorting,
                .ClosedTitle = agendaItem.ClosedTitle
            }
        End Function

        ''' <summary>
        ''' Throws ArgumentNullException when provider is Nothing. Otherwise it returns whatever the
        ''' provider's AgendaItemForMerge member returns for the meeting and agenda type, passing
        ''' both flags through unchanged.
        ''' </summary>
        Public Shared Function Load(provider As Provider, meetingId As Integer, agendaType As Enums.AgendaItemType, loadAttachments As Boolean, loadForExternalPublish As Boolean) As GartaNiaObjectList(Of AgendaItemForMerge)

            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemForMerge.Load(meetingId, agendaType, loadAttachments, loadForExternalPublish)
        End Function

        ''' <summary>
        ''' Same check and hand-off as Load, calling the provider's LoadSortedList. This class does
        ''' not sort the result itself; ordering comes from the provider.
        ''' </summary>
        Public Shared Function LoadSortedList(provider As Provider, meetingId As Integer, agendaType As Enums.AgendaItemType, loadAttachments As Boolean) As GartaNiaObjectList(Of AgendaItemForMerge)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemForMerge.LoadSortedList(meetingId, agendaType, loadAttachments)
        End Function

        ''' <summary>
        ''' Same pattern, calling the provider's LoadSortedListWithPdfDecisions.
        ''' </summary>
        Public Shared Function LoadSortedListWithPdfDecisions(provider As Provider, meetingId As Integer, agendaType As Enums.AgendaItemType) As GartaNiaObjectList(Of AgendaItemForMerge)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemForMerge.LoadSortedListWithPdfDecisions(meetingId, agendaType)
        End Function

        ''' <summary>
        ''' Same pattern, calling the provider's LoadSortedListWithDecisions.
        ''' </summary>
        Public Shared Function LoadSortedListWithDecisions(provider As Provider, meetingId As Integer, agendaType As Enums.AgendaItemType) As GartaNiaObjectList(Of AgendaItemForMerge)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemForMerge.LoadSortedListWithDecisions(meetingId, agendaType)
        End Function
    End Class

End Namespace

Namespace Model.Agenda
    ''' <summary>
    ''' Orders items by AgendaItemType, then Sorting, then Title, for any sort routine that takes an
    ''' IComparer.
    ''' </summary>
    Public Class AgendaItemForMergeComparer
        Implements IComparer(Of AgendaItemForMerge)

        ''' <summary>
        ''' Nothing sorts before any item, and two Nothing values are equal. For two items, the
        ''' first key that differs decides. For example, both of type 1 with Sorting 5 and 2 give
        ''' 5.CompareTo(2) &gt; 0, so x comes after y. The title decides only when type and Sorting
        ''' tie.
        ''' </summary>
        Public Function Compare(x As AgendaItemForMerge, y As AgendaItemForMerge) As Integer Implements IComparer(Of AgendaItemForMerge).Compare
            If x Is Nothing AndAlso y IsNot Nothing Then
                Return -1
            ElseIf x IsNot Nothing AndAlso y Is Nothing Then
                Return 1
            ElseIf x Is Nothing AndAlso y Is Nothing Then
                Return 0
            End If

            Dim output As Integer = 0
            ' Types are compared by their Integer values, so the enum's numeric order, not its
            ' names, sets the order of the groups.
            output = CInt(x.AgendaItemType).CompareTo(CInt(y.AgendaItemType))
            If output <> 0 Then
                Return output
            End If

            ' Sorter efter order
            output = x.Sorting.CompareTo(y.Sorting)
            If output <> 0 Then
                Return output
            End If

            ' Delegates to Functions.String.CompareStrings and returns its result as is, so items
            ' whose titles compare equal count as equal.
            output = Functions.String.CompareStrings(x.Title, y.Title)
            Return output
        End Function

    End Class
End Namespace
