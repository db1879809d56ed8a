' Represents one file or folder entry in a file report, with its name, type, extensions, last-edit
' data, path, notes and tasks. Instances come from the provider through the shared Load methods or
' from XML through FromXml, and ToXml writes them back. The Build methods turn a list of entries
' into plain text. Each one writes a Path as a heading the first time that path is seen and lists
' the entry under it, shifting dates by the summer and winter offsets through
' GartaNiaDate.AddLocalOffsetHours and taking wording from Label.GetLabel.
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Text
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports System.IO

Namespace Model.DocumentsAndFiles
Public Class FileReportObject
    Inherits GartaNiaObject
#Region "Properties"
    Public Property ObjectName As String
    Public Property ObjectType As String

    ''' <summary>
    ''' Backing list for FileTypes. The getter creates it on first read, so FileTypes never returns
    ''' Nothing, even after Nothing has been assigned.
    ''' </summary>
    Private _FileTypes As List(Of String)
    ''' <summary>
    ''' Контролира дали обекта е файл. Ако е празно значи, че обекта е папка и полето не може да бъде попълнено.
    ''' </summary>
    Public Property FileTypes As List(Of String)
        Get
            If _FileTypes Is Nothing Then _FileTypes = New List(Of String)
            Return _FileTypes
        End Get
        Set(value As List(Of String))
            _FileTypes = value
        End Set
    End Property

    ''' <summary>
    ''' Връща разширението на файла от списъка с разширения от полето FileTypes
    ''' </summary>
    Public ReadOnly Property FileType As String
        Get
            ' Sort reorders the stored list in place on every read, so FileTypes itself stays
            ' sorted afterwards. For example, {"pdf","doc"} gives "doc,pdf", and an empty list
            ' gives an empty string, which the Format methods treat as a folder.
            Me.FileTypes.Sort()
            Return String.Join(",", Me.FileTypes.ToArray)
        End Get
    End Property
    Public Property ObjectLastEdited As Date
    ''' <summary>
    ''' ToLocalTime treats a value whose Kind is Unspecified as UTC. The text reports do not use
    ''' this property; they shift ObjectLastEdited by explicit offsets instead.
    ''' </summary>
    Public ReadOnly Property ObjectLastEdited_LocalTime As Date
        Get
            Return Me.ObjectLastEdited.ToLocalTime
        End Get
    End Property
    Public Property ObjectLastEditedBy As String
    Public Property ObjectDescription As String
    Public Property Path As String

    ''' <summary>
    ''' Created on first read, so report loops over Notes never meet Nothing.
    ''' </summary>
    Private _Notes As GartaNiaObjectList(Of Note)
    Public Property Notes As GartaNiaObjectList(Of Note)
        Get
            If _Notes Is Nothing Then _Notes = New GartaNiaObjectList(Of Note)
            Return _Notes
        End Get
        Set(value As GartaNiaObjectList(Of Note))
            _Notes = value
        End Set
    End Property

    ''' <summary>
    ''' Declared as Notification, but BuildTasksOutput converts every item to TaskNotification while
    ''' iterating.
    ''' </summary>
    Private _Tasks As GartaNiaObjectList(Of Notification.Notification)
    Public Property Tasks As GartaNiaObjectList(Of Notification.Notification)
        Get
            If _Tasks Is Nothing Then _Tasks = New GartaNiaObjectList(Of Notification.Notification)
            Return _Tasks
        End Get
        Set(value As GartaNiaObjectList(Of Notification.Notification))
            _Tasks = value
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Friend, so code outside the assembly gets instances only through Create or FromXml.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub
#End Region

#Region "Factory methods"
    ''' <summary>
    ''' Unlike the FromXml methods, this rejects a null provider up front.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As FileReportObject
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim obj As New FileReportObject(provider)
        Return obj
    End Function

#End Region

#Region "Public methods"
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' This overload names and creates the element itself and appends it to parentElement, without
    ''' calling MyBase.ToXml. Its tag can therefore differ from the class name, so it must be read
    ''' back with the FromXml overload that takes a name.
    ''' </summary>
    Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
        Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
        SetAttribute(element, "objectName", Me.ObjectName)
        SetAttribute(element, "objectType", Me.ObjectType)
        ' FileType is the sorted, comma-joined form of FileTypes, and FromXml splits it on commas
        ' again. Reading it here also sorts FileTypes in place.
        SetAttribute(element, "fileType", Me.FileType)
        SetAttribute(element, "path", Me.Path)
        ' Written as stored, not as the local-time value.
        SetAttribute(element, "objectLastEdited", Me.ObjectLastEdited)
        SetAttribute(element, "objectLastEditedBy", Me.ObjectLastEditedBy)
        SetAttribute(element, "objectDescription", Me.ObjectDescription)
        ' The Notes and Tasks getters create empty lists, so these conditions hold for every
        ' instance. What an empty list writes is decided by the list's own ToXml.
        If Me.Notes IsNot Nothing Then Me.Notes.ToXml(element, "notes")
        If Me.Tasks IsNot Nothing Then Me.Tasks.ToXml(element, "tasks")
        parentElement.AppendChild(element)
    End Sub

    ''' <summary>
    ''' Starts from the element produced by MyBase.ToXml and then adds the same attributes and child
    ''' lists as the named overload, so either output carries the same data.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "objectName", Me.ObjectName)
        SetAttribute(element, "objectType", Me.ObjectType)
        SetAttribute(element, "fileType", Me.FileType)
        SetAttribute(element, "path", Me.Path)
        SetAttribute(element, "objectLastEdited", Me.ObjectLastEdited)
        SetAttribute(element, "objectLastEditedBy", Me.ObjectLastEditedBy)
        SetAttribute(element, "objectDescription", Me.ObjectDescription)
        If Me.Notes IsNot Nothing Then Me.Notes.ToXml(element, "notes")
        If Me.Tasks IsNot Nothing Then Me.Tasks.ToXml(element, "tasks")
        Return element
    End Function

    ''' <summary>
    ''' Requires the element's tag to be exactly "FileReportObject" and throws ArgumentException
    ''' otherwise. The provider is not checked; it is dereferenced only when a notes or tasks child
    ''' is present.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As FileReportObject
        If currentElement.Name <> GetType(FileReportObject).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FileReportObject).Name, currentElement.Name))
        End If
        Dim obj As New FileReportObject(provider)
        With obj
            .ObjectName = GetString(currentElement, "objectName")
            ' Reverses the comma join from ToXml: "doc,pdf" becomes {"doc","pdf"}. A missing or
            ' empty attribute leaves FileTypes as the empty list the getter creates, which the
            ' reports show as a folder.
            If Not String.IsNullOrEmpty(GetString(currentElement, "fileType")) Then .FileTypes = New List(Of String)(GetString(currentElement, "fileType").Split(","c))
            .ObjectType = GetString(currentElement, "objectType")
            .Path = GetString(currentElement, "path")
            .ObjectLastEdited = GetDate(currentElement, "objectLastEdited")
            .ObjectLastEditedBy = GetString(currentElement, "objectLastEditedBy")
            .ObjectDescription = GetString(currentElement, "objectDescription")
            ' Item returns the first child element with that name. When there is none, Notes and
            ' Tasks keep their lazily created empty lists.
            If currentElement.Item("notes") IsNot Nothing Then .Notes = GartaNiaObjectList(Of Note).FromXml(provider.Note, currentElement, "notes")
            If currentElement.Item("tasks") IsNot Nothing Then .Tasks = GartaNiaObjectList(Of Notification.Notification).FromXml(provider.Notification, currentElement, "tasks")
        End With
        Return obj
    End Function

    ''' <summary>
    ''' Scans only the direct children of parentElement and builds an object from the first element
    ''' whose name matches. Returns Nothing when there are no children or no match. The tag is not
    ''' checked against the class name, so this reads output of the named ToXml overload.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As FileReportObject
        If parentElement.HasChildNodes Then
            For Each childNode As Xml.XmlNode In parentElement.ChildNodes
                If childNode.Name = name Then
                    ' ChildNodes can hold text or comment nodes, so TryCast skips any matching
                    ' node that is not an element.
                    Dim childElement As System.Xml.XmlElement = TryCast(childNode, System.Xml.XmlElement)
                    If childElement IsNot Nothing Then
                        Dim obj As New FileReportObject(provider)
                        With obj
                            .ObjectName = GetString(childElement, "objectName")
                            If Not String.IsNullOrEmpty(GetString(childElement, "fileType")) Then .FileTypes = New List(Of String)(GetString(childElement, "fileType").Split(","c))
                            .ObjectType = GetString(childElement, "objectType")
                            .Path = GetString(childElement, "path")
                            .ObjectLastEdited = GetDate(childElement, "objectLastEdited")
                            .ObjectLastEditedBy = GetString(childElement, "objectLastEditedBy")
                            .ObjectDescription = GetString(childElement, "objectDescription")
                            If childElement.Item("notes") IsNot Nothing Then .Notes = GartaNiaObjectList(Of Note).FromXml(provider.Note, childElement, "notes")
                            If childElement.Item("tasks") IsNot Nothing Then .Tasks = GartaNiaObjectList(Of Notification.Notification).FromXml(provider.Notification, childElement, "tasks")
                        End With
                        ' Returns at the first match, so later siblings with the same name are
                        ' ignored.
                        Return obj
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function
#End Region

#Region "Shared methods"
    ''' <summary>
    ''' Each Load method throws on a null provider and otherwise passes fileId unchanged to
    ''' provider.FileReportObject. The list it returns is the input that the matching Build method
    ''' formats.
    ''' </summary>
    Public Shared Function LoadStructure(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadStructure(fileId)
    End Function

    Public Shared Function LoadDocuments(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadDocuments(fileId)
    End Function

    Public Shared Function LoadAllNotes(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadAllNotes(fileId)
    End Function

    Public Shared Function LoadDocumentNotes(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadDocumentNotes(fileId)
    End Function

    Public Shared Function LoadFileFolderNotes(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadFileFolderNotes(fileId)
    End Function

    Public Shared Function LoadTasks(provider As Provider, fileId As Integer) As GartaNiaObjectList(Of FileReportObject)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.FileReportObject.LoadTasks(fileId)
    End Function

    ''' <summary>
    ''' For each entry this writes a line with the name, last-edited date and editor, then a line
    ''' with the type and extensions, then an optional description line and a blank line. A new path
    ''' heading is preceded by a blank line.
    ''' </summary>
    Public Shared Function BuildDocumentsOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject), localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As String
        Dim strBuilder As New StringBuilder
        ' Holds the paths already written. Contains compares strings by value and
        ' case-sensitively. The input is expected in path order: with paths A, B, A, the third
        ' entry has no heading of its own and appears under B.
        Dim arrayListPaths As New ArrayList
        For Each fReportObject As FileReportObject In fileReportObjects
            If Not arrayListPaths.Contains(fReportObject.Path) Then
                strBuilder.Append(vbCrLf)
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(fReportObject.ObjectName & " ")
            ' The date is shifted with the summer or winter offset rather than ToLocalTime.
            ' ToString formats it in the current culture.
            strBuilder.Append(Label.GetLabel("@General_LastEditedSpecified", CStr(GartaNiaDate.AddLocalOffsetHours(fReportObject.ObjectLastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToString)))
            strBuilder.Append(" ")
            strBuilder.Append(Label.GetLabel("@General_By", CStr(fReportObject.ObjectLastEditedBy)))
            strBuilder.Append(vbCrLf)
            ' Gives, for example, "(Document, (doc,pdf))", or "(Folder)" when FileTypes is empty.
            strBuilder.Append(FormatDocumentsOutput(fReportObject))
            strBuilder.Append(vbCrLf)
            If Not String.IsNullOrEmpty(fReportObject.ObjectDescription) Then
                strBuilder.Append(Label.GetLabel("@General_DescriptionSpecified", CStr(fReportObject.ObjectDescription)))
                strBuilder.Append(vbCrLf)
            End If
            strBuilder.Append(vbCrLf)
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Създава изходен низ, който съдържа всички бележки към всеки документ
    ''' </summary>
    Public Shared Function BuildDocumentNotesOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject), localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As String
        ' Unlike BuildDocumentsOutput, path headings are not preceded by a blank line. An entry
        ' without notes still gets its "name, type" line and a closing blank line.
        Dim strBuilder As New StringBuilder
        Dim arrayListPaths As New ArrayList
        For Each fReportObject As FileReportObject In fileReportObjects
            If Not arrayListPaths.Contains(fReportObject.Path) Then
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(String.Format("{0}, {1}", fReportObject.ObjectName, fReportObject.ObjectType))
            strBuilder.Append(vbCrLf)

            For Each note As Note In fReportObject.Notes
                ' An empty subject is dropped together with its trailing space, so the line starts
                ' directly with the last-edited label.
                If Not String.IsNullOrEmpty(note.Subject) Then strBuilder.Append(note.Subject & " ")
                strBuilder.Append(Label.GetLabel("@General_LastEditedSpecified", CStr(GartaNiaDate.AddLocalOffsetHours(note.Edited, localOffsetHoursSummer, localOffsetHoursWinter).ToString)))
                strBuilder.Append(" ")
                strBuilder.Append(Label.GetLabel("@General_By", CStr(note.EditedByLoginName)))
                ' The body gets its own line only when it is present. Otherwise the note is closed
                ' just by the line break that follows.
                If Not String.IsNullOrEmpty(note.Body) Then
                    strBuilder.Append(vbCrLf)
                    strBuilder.Append(note.Body)
                    strBuilder.Append(vbCrLf)
                End If
                strBuilder.Append(vbCrLf)
            Next
            strBuilder.Append(vbCrLf)
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Създава изходен низ, който съдържа всички бележки към папките и и файловете в папката.
    ''' </summary>
    Public Shared Function BuildFileFolderNotesOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject), localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As String
        ' Produces the same layout as BuildDocumentNotesOutput. The two differ only in the list
        ' that callers pass in, such as the one from LoadFileFolderNotes or LoadDocumentNotes.
        Dim strBuilder As New StringBuilder
        Dim arrayListPaths As New ArrayList
        For Each fReportObject As FileReportObject In fileReportObjects
            If Not arrayListPaths.Contains(fReportObject.Path) Then
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(String.Format("{0}, {1}", fReportObject.ObjectName, fReportObject.ObjectType))
            strBuilder.Append(vbCrLf)
            For Each note As Note In fReportObject.Notes
                If Not String.IsNullOrEmpty(note.Subject) Then strBuilder.Append(note.Subject & " ")
                strBuilder.Append(Label.GetLabel("@General_LastEditedSpecified", CStr(GartaNiaDate.AddLocalOffsetHours(note.Edited, localOffsetHoursSummer, localOffsetHoursWinter).ToString)))
                strBuilder.Append(" ")
                strBuilder.Append(Label.GetLabel("@General_By", CStr(note.EditedByLoginName)))
                If Not String.IsNullOrEmpty(note.Body) Then
                    strBuilder.Append(vbCrLf)
                    strBuilder.Append(note.Body)
                    strBuilder.Append(vbCrLf)
                End If
                strBuilder.Append(vbCrLf)
            Next
            strBuilder.Append(vbCrLf)
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Създава изходен низ, който съдържа бележки към файлове, папки и документи, като папките и документите са групирани в обща структура.
    ''' </summary>
    Public Shared Function BuildAllNotesOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject), localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As String
        Dim strBuilder As New StringBuilder
        Dim arrayListPaths As New ArrayList
        ' Despite its name, this flag is True only while the first entry is processed.
        Dim lastElement As Boolean = True
        For Each fReportObject As FileReportObject In fileReportObjects

            ' The first entry never gets a heading, and its path is not recorded. With paths X, X,
            ' Y, the first X entry has no heading, the second writes heading X, and the third
            ' writes heading Y.
            If Not arrayListPaths.Contains(fReportObject.Path) AndAlso lastElement = False Then
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(String.Format("{0}, {1}", fReportObject.ObjectName, fReportObject.ObjectType))
            strBuilder.Append(vbCrLf)
            For Each note As Note In fReportObject.Notes
                If Not String.IsNullOrEmpty(note.Subject) Then strBuilder.Append(note.Subject & " ")
                strBuilder.Append(Label.GetLabel("@General_LastEditedSpecified", CStr(GartaNiaDate.AddLocalOffsetHours(note.Edited, localOffsetHoursSummer, localOffsetHoursWinter).ToString)))
                strBuilder.Append(" ")
                strBuilder.Append(Label.GetLabel("@General_By", CStr(note.EditedByLoginName)))
                If Not String.IsNullOrEmpty(note.Body) Then
                    strBuilder.Append(vbCrLf)
                    strBuilder.Append(note.Body)
                    strBuilder.Append(vbCrLf)
                End If
                strBuilder.Append(vbCrLf)
            Next
            ' Every entry except the first is followed by an extra blank line.
            If lastElement = False Then strBuilder.Append(vbCrLf)
            lastElement = False
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Създава изходен низ, който съдържа структурата на папки и документи, както и информация относно тяхните имена и разширения
    ''' </summary>
    Public Shared Function BuildStructureOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject)) As String
        ' Lists entries without dates or notes, one FormatStructureOutput line each, under path
        ' headings that are preceded by a blank line.
        Dim strBuilder As New StringBuilder
        Dim arrayListPaths As New ArrayList
        For Each fReportObject As FileReportObject In fileReportObjects
            If Not arrayListPaths.Contains(fReportObject.Path) Then
                strBuilder.Append(vbCrLf)
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(FormatStructureOutput(fReportObject))
            strBuilder.Append(vbCrLf)
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Uses the same first-entry rule as BuildAllNotesOutput: the first entry gets no heading, its
    ''' path is not recorded, and it gets no trailing blank line. Each task adds subject, assignee
    ''' and due-date lines followed by a blank line.
    ''' </summary>
    Public Shared Function BuildTasksOutput(fileReportObjects As GartaNiaObjectList(Of FileReportObject), localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As String
        Dim strBuilder As New StringBuilder
        Dim arrayListPaths As New ArrayList
        Dim lastElement As Boolean = True
        For Each fReportObject As FileReportObject In fileReportObjects
            If Not arrayListPaths.Contains(fReportObject.Path) AndAlso Not lastElement Then
                strBuilder.Append(vbCrLf)
                strBuilder.Append(fReportObject.Path)
                strBuilder.Append(vbCrLf)
                arrayListPaths.Add(fReportObject.Path)
            End If
            strBuilder.Append(FormatStructureOutput(fReportObject))
            strBuilder.Append(vbCrLf)
            ' For Each converts every item in Tasks to TaskNotification. An item of another
            ' Notification type throws InvalidCastException here.
            For Each task As TaskNotification In fReportObject.Tasks
                strBuilder.Append(Label.GetLabel("@General_TaskSpecified", CStr(task.Subject)))
                strBuilder.Append(vbCrLf)
                strBuilder.Append(Label.GetLabel("@General_AssignedTo", CStr(task.AssignedTo_DisplayName)))
                strBuilder.Append(vbCrLf)
                ' The due date is shifted by the offsets, then Date drops the time, and the result
                ' is printed as a short date in the current culture.
                strBuilder.Append(Label.GetLabel("@General_TaskIsDue", CStr(GartaNiaDate.AddLocalOffsetHours(task.DueDate, localOffsetHoursSummer, localOffsetHoursWinter).Date.ToShortDateString)))
                strBuilder.Append(vbCrLf)
                strBuilder.Append(vbCrLf)
            Next
            If lastElement = False Then strBuilder.Append(vbCrLf)
            lastElement = False
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Only the path text is parsed for its extension. FileInfo throws ArgumentException for an
    ''' empty name or invalid path characters.
    ''' </summary>
    Public Shared Function IsFileAllowedForReportTemplate(fileName As String) As Boolean
        Dim fileInfo As New IO.FileInfo(fileName)
        ' Extension includes the leading dot, and Select Case compares case-sensitively here.
        ' "Report.docx" returns True, while "Report.DOCX" gives ".DOCX" and returns False.
        Select Case fileInfo.Extension
            Case ".doc", ".docx", ".xls", ".xlsx", ".msg"
                Return True
            Case Else
                Return False
        End Select
    End Function

#End Region

#Region "Private methods"
    ''' <summary>
    ''' For example, name "Contract", type "Document" and FileTypes {"pdf","doc"} give "Contract
    ''' (Document, (doc,pdf))". With no file types, the result is "Contract (Document)". Reading
    ''' FileType also sorts the list.
    ''' </summary>
    Private Shared Function FormatStructureOutput(fileReportObject As FileReportObject) As String
        If Not String.IsNullOrEmpty(fileReportObject.FileType) Then
            Return String.Format("{0} ({1}, ({2}))", fileReportObject.ObjectName, fileReportObject.ObjectType, fileReportObject.FileType)
        Else
            Return String.Format("{0} ({1})", fileReportObject.ObjectName, fileReportObject.ObjectType)
        End If
    End Function

    ''' <summary>
    ''' Same as FormatStructureOutput but without the name, because BuildDocumentsOutput already
    ''' wrote the name on the line above.
    ''' </summary>
    Private Shared Function FormatDocumentsOutput(fileReportObject As FileReportObject) As String
        If Not String.IsNullOrEmpty(fileReportObject.FileType) Then
            Return String.Format("({0}, ({1}))", fileReportObject.ObjectType, fileReportObject.FileType)
        Else
            Return String.Format("({0})", fileReportObject.ObjectType)
        End If
    End Function
#End Region
End Class
End Namespace
