' Represents one entry in a document's mail list, identified by document, list role, table and
' record, and moves it between XML attributes, the provider's loaders and the change log. FromXml
' reads the same five attributes that ToXml writes, so renaming an attribute means changing both
' sides. Equality and the unique key use only the four identifying fields and ignore DisplayName.
' The static helpers compare an earlier and a later list of parts, grouped by the localized label
' of each part's role. They build a log data string, which LogDailyMailChanges then writes to an
' existing log entry or to a new one.
Imports System.Xml
Imports GartaNia.Fundamentals.Collections
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.MailList

Public Class DocumentMailListPart
    Inherits GartaNiaObject
    Implements IComparableItem

    ''' <summary>
    ''' Value type holding the same four fields that Equals compares; GetUniqueKey returns one of
    ''' these.
    ''' </summary>
    Public Structure PartKey

        Public Sub New( documentId As Integer, partMailListType As PartMailListType, partTableId As TableId, partRecordId As Integer)
            Me.DocumentId = documentId
            Me.PartMailListType = partMailListType
            Me.PartTableId = partTableId
            Me.PartRecordId = partRecordId
        End Sub

        Public Property DocumentId As Integer
        Public Property PartMailListType As PartMailListType
        Public Property PartTableId As TableId
        Public Property PartRecordId As Integer
    End Structure

    ''' <summary>
    ''' Friend, so code outside the assembly gets instances through Create, FromXml or the provider
    ''' loaders.
    ''' </summary>
    Friend Sub New( provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Empty override: calling Reload leaves every field as it is.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    Private _DocumentId As Integer
    Public Property DocumentId As Integer
        Get
            Return Me._DocumentId
        End Get
        Set
            Me._DocumentId = value
        End Set
    End Property

    Private _PartMailListType As PartMailListType
    Public Property PartMailListType As PartMailListType
        Get
            Return Me._PartMailListType
        End Get
        Set
            Me._PartMailListType = value
        End Set
    End Property

    Private _PartTableId As TableId
    Public Property PartTableId As TableId
        Get
            Return Me._PartTableId
        End Get
        Set
            Me._PartTableId = value
        End Set
    End Property

    Private _PartRecordId As Integer
    Public Property PartRecordId As Integer
        Get
            Return Me._PartRecordId
        End Get
        Set
            Me._PartRecordId = value
        End Set
    End Property

    ''' <summary>
    ''' Used only as the text in log strings; it takes no part in Equals or in the unique key.
    ''' </summary>
    Private _DisplayName As String
    Public Property DisplayName As String
        Get
            Return Me._DisplayName
        End Get
        Set
            Me._DisplayName = value
        End Set
    End Property

#Region "Create"

    Public Shared Function Create( provider As Provider) As DocumentMailListPart
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New DocumentMailListPart(provider)
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Reads the element itself, whose tag must equal the class name or an ArgumentException is
    ''' thrown. The attribute "recordId" fills PartRecordId, and the enum values are stored as
    ''' integers.
    ''' </summary>
    Public Shared Function FromXml( provider As Provider, currentElement As XmlElement) As DocumentMailListPart
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If Not( currentElement.Name = GetType(DocumentMailListPart).Name) Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(DocumentMailListPart).Name}. Was {currentElement.Name}.")

        Dim part = New DocumentMailListPart ( provider)
        part.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
        part.PartMailListType = CType(SerializableObject.GetInteger(currentElement, "partMailListType"), PartMailListType)
        part.PartTableId = CType(SerializableObject.GetInteger(currentElement, "partTableId"), TableId)
        part.PartRecordId = SerializableObject.GetInteger(currentElement, "recordId")
        part.DisplayName = SerializableObject.GetString(currentElement, "displayName")
        Return part
    End Function


    ''' <summary>
    ''' Scans only the direct children of parentElement and reads the first element whose tag equals
    ''' name. It returns Nothing when there are no children or no match. A non-element node with
    ''' that name is skipped.
    ''' </summary>
    Public Shared Function FromXml( provider As Provider, parentElement As XmlElement, name As String) As DocumentMailListPart
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        If Not parentElement.HasChildNodes Then Return Nothing
        For Each node As XmlNode In parentElement.ChildNodes
            If node.Name = name Then
                Dim currentElement = TryCast(node, XmlElement)
                If currentElement IsNot Nothing Then
                    Dim part = New DocumentMailListPart ( provider)
                    part.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
                    part.PartMailListType = CType(SerializableObject.GetInteger(currentElement, "partMailListType"), PartMailListType)
                    part.PartTableId = CType(SerializableObject.GetInteger(currentElement, "partTableId"), TableId)
                    part.PartRecordId = SerializableObject.GetInteger(currentElement, "recordId")
                    part.DisplayName = SerializableObject.GetString(currentElement, "displayName")
                    Return part
                End If
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' The base call creates the element. The attributes added here are exactly the ones both
    ''' FromXml overloads read back, with enums written as their integer values.
    ''' </summary>
    Public Overrides Function ToXml( parentElement As XmlElement) As XmlElement
        Dim currentElement = MyBase.ToXml(parentElement)
        SetAttribute(currentElement, "documentId", Me.DocumentId)
        SetAttribute(currentElement, "partMailListType", CType(Me.PartMailListType, Integer))
        SetAttribute(currentElement, "partTableId", CType(Me.PartTableId, Integer))
        SetAttribute(currentElement, "recordId", Me.PartRecordId)
        SetAttribute(currentElement, "displayName", Me.DisplayName)
        Return currentElement
    End Function


#End Region

#Region "Load"

    ''' <summary>Load all parts of specified document. (MailList + NotificationEmail)</summary>
    Public Shared Function LoadByDocumentId( provider As Provider, documentId As Integer) As GartaNiaObjectList(Of DocumentMailListPart)
        ' A non-positive id returns Nothing, not an empty list, so callers must check for Nothing.
        ' Because this check runs first, a null provider with id 0 does not throw.
        If documentId <= 0 Then Return Nothing
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentMailListPart.LoadByDocumentId(documentId)
    End Function

    ''' <summary>Load all parts of specified document. (MailList + NotificationEmail + Daily mail)</summary>
    Public Shared Function LoadDailyMailByDocumentId( provider As Provider, documentId As Integer) As GartaNiaObjectList(Of DocumentMailListPart)
        ' Same guards and order as LoadByDocumentId; only the provider query differs.
        If documentId <= 0 Then Return Nothing
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentMailListPart.LoadDailyMailByDocumentId(documentId)
    End Function

#End Region

#Region "Equals"

    ''' <summary>
    ''' Requires the exact same runtime type, so a subclass instance never equals a base instance.
    ''' Two parts with different DisplayName values still compare equal.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing OrElse Not( Me.GetType().Equals(obj.GetType())) Then Return False

        Dim part As DocumentMailListPart = CType(obj, DocumentMailListPart)
        If Me.DocumentId <> part.DocumentId Then Return False
        If Me.PartMailListType <> part.PartMailListType Then Return False
        If Me.PartTableId <> part.PartTableId Then Return False
        If Me.PartRecordId <> part.PartRecordId Then Return False
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Hides the base Clone only to give callers a typed result.
    ''' </summary>
    Public Shadows Function Clone() As DocumentMailListPart
        Return CType(MyBase.Clone(),DocumentMailListPart)
    End Function


    ''' <summary>
    ''' An empty entryData means no difference was found, so nothing is logged. A positive
    ''' entryDataId overwrites the data of that existing entry. Otherwise a new entry is logged
    ''' against recordId and tableId under the provider's current user.
    ''' </summary>
    Public Shared Sub LogDailyMailChanges(provider As Provider, entryData As String, entryDataId As Int32, recordId As Int32, tableId As TableId, actionId As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType, logEntryId As Integer)
        If entryData = "" Then Return
        If entryDataId > 0 Then
            LogEntry.Update(provider, entryDataId, entryData)
            Return
        End If
        LogEntry.Log(provider, recordId, tableId, provider.UserId, actionId, "", entryData, 0)
    End Sub

    ''' <summary>
    ''' Counts parts per role label in both lists and pads the counts so both dictionaries share
    ''' every label. A label whose counts differ is logged with its full before and after names. A
    ''' label with equal counts is logged only if some previous part has no current part with the
    ''' same table, record and type. Example: previous Attention {A, B} and current Attention {A, C}
    ''' give counts of 2 and 2, but B has no match, so one entry holds "A, B" and "A, C". Entries
    ''' are joined by ChrW(1).
    ''' </summary>
    Public Shared Function GetDifferencesFromMailParts( previousParts As GartaNiaObjectList(Of DocumentMailListPart), currentParts As GartaNiaObjectList(Of DocumentMailListPart)) As String
        Dim dataFinal As String = ""

        ' Roles that have no label map to the empty string, so all of them share a single counter.
        Dim previousData As New Dictionary(Of String, Integer)
        For Each part As DocumentMailListPart In previousParts
            Dim fieldName As String = GetFieldNameForLog(part)
            If previousData.ContainsKey(fieldName) Then
                previousData(fieldName) += 1
            Else
                previousData.Add(fieldName, 1)
            End If
        Next

        Dim currentData As New Dictionary(Of String, Integer)
        For Each part As DocumentMailListPart In currentParts
            Dim fieldName As String = GetFieldNameForLog(part)
            If currentData.ContainsKey(fieldName) Then
                currentData(fieldName) += 1
            Else
                currentData.Add(fieldName, 1)
            End If
        Next

        ' Padding both ways makes the lookup currentData(pair.Key) below safe. It also means a
        ' label that exists only in the current list is still visited through previousData.
        For Each pair In previousData
            If Not currentData.ContainsKey(pair.Key) Then
                currentData.Add(pair.Key,  0)
            End If
        Next

        For Each pair In currentData
            If Not previousData.ContainsKey(pair.Key) Then
                previousData.Add(pair.Key, 0)
            End If
        Next

        For Each pair In previousData
            Dim prevData As String = ""
            Dim currData As String = ""
            If pair.Value <> currentData(pair.Key) Then
                prevData = GetMailPartsAsString(previousParts, pair.Key)
                currData = GetMailPartsAsString(currentParts, pair.Key)
                ' ChrW(1) separates entries, so a separator is added only after the first entry.
                If dataFinal.Length > 0 Then dataFinal += ChrW(1)
                dataFinal += LogEntry.GetLogEntryDataString(pair.Key, prevData, currData)
            Else
                ' Equal counts can hide a swap. With the same count, any added part implies a
                ' removed one, so searching only the previous parts for a missing match is enough.
                For Each part As DocumentMailListPart In previousParts
                    Dim fieldName = GetFieldNameForLog(part)
                    If pair.Key = fieldName Then
                        Dim anyPartWithDataExists As Boolean = False
                        For Each comparePart As DocumentMailListPart In currentParts
                            Dim compareFieldName = GetFieldNameForLog(comparePart)
                            ' The document id and DisplayName are not compared, so a part that is
                            ' only renamed counts as unchanged.
                            If compareFieldName = fieldName AndAlso part.PartTableId = comparePart.PartTableId AndAlso part.PartRecordId = comparePart.PartRecordId AndAlso part.PartMailListType = comparePart.PartMailListType Then
                                anyPartWithDataExists = True
                                Exit For
                            End If
                        Next
                        If Not anyPartWithDataExists Then
                            prevData = GetMailPartsAsString(previousParts, fieldName)
                            currData = GetMailPartsAsString(currentParts, fieldName)
                            If dataFinal.Length > 0 Then dataFinal += ChrW(1)
                            dataFinal += LogEntry.GetLogEntryDataString(pair.Key, prevData, currData)
                            ' Stops after the first unmatched part, so each label adds at most one
                            ' entry.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next

        Return dataFinal
    End Function

    ''' <summary>
    ''' Role types not listed below return String.Empty.
    ''' </summary>
    Private Shared Function GetFieldNameForLog(part As DocumentMailListPart) As String
        Dim fieldName As String = String.Empty
        Select Case part.PartMailListType
            Case PartMailListType.Attention
                fieldName = Label.GetLabel("@General_MailListAttention")
            Case PartMailListType.CopyTo
                fieldName = Label.GetLabel("@General_MailListCopyTo")
            Case PartMailListType.Department
                fieldName = Label.GetLabel("@General_MailListDepartment")
            Case PartMailListType.DailyMailUser
                fieldName = Label.GetLabel("@SKI_DailyMailAssignedUsers")
            Case PartMailListType.DailyMailGroup
                fieldName = Label.GetLabel("@SKI_DailyMailAssignedGroup")
        End Select

        Return fieldName
    End Function

    ''' <summary>
    ''' Joins the DisplayName of every part whose label matches, in list order, with ", " between
    ''' them. Returns an empty string when none match.
    ''' </summary>
    Private Shared Function GetMailPartsAsString(list As GartaNiaObjectList(Of DocumentMailListPart), stringForCompare As String) As String
        Dim partsAsString As String = ""
        For Each part As DocumentMailListPart In list
            Dim fieldName = GetFieldNameForLog(part)
            If fieldName = stringForCompare Then
                If partsAsString.Length > 0 Then partsAsString += ", "
                partsAsString += part.DisplayName
            End If
        Next

        Return partsAsString
    End Function

    ''' <summary>
    ''' Never returns Nothing: a Nothing input gives an empty list.
    ''' </summary>
    Public Shared Function GetAssignedUsersParts( dailyMailParts As GartaNiaObjectList(Of DocumentMailListPart)) As GartaNiaObjectList(Of DocumentMailListPart)
        Dim userParts As New GartaNiaObjectList(Of DocumentMailListPart)

        If dailyMailParts IsNot Nothing Then
            For Each part As DocumentMailListPart In dailyMailParts
                If part.PartMailListType = PartMailListType.DailyMailUser Then
                    userParts.Add(part)
                End If
            Next
        End If

        Return userParts
    End Function

    ''' <summary>
    ''' Returns the first DailyMailGroup part, ignoring any others, or Nothing when there is none or
    ''' the list is Nothing.
    ''' </summary>
    Public Shared Function GetAssignedGroupPart( dailyMailParts As GartaNiaObjectList(Of DocumentMailListPart)) As DocumentMailListPart
        If dailyMailParts IsNot Nothing Then
            Return dailyMailParts.Where(Function( o) o.PartMailListType = PartMailListType.DailyMailGroup).FirstOrDefault()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a fresh PartKey from the same four fields that Equals uses.
    ''' </summary>
    Public ReadOnly Property GetUniqueKey As Object Implements IComparableItem.GetUniqueKey
        Get
            Return New PartKey(Me.DocumentId, Me.PartMailListType, Me.PartTableId, Me.PartRecordId)
        End Get
    End Property

End Class

End Namespace
