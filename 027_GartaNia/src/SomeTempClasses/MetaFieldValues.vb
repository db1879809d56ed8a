' Holds the runtime state of one meta field: a string value, visibility, mandatory flag, an action
' and a list of picker references. IsValueSet becomes true once FieldValue is assigned or any
' AddPicker call runs. Clear only raises the IsSetToClear flag and empties nothing. PickerData
' entries are kept unique by table and record, and GetItemSelectorValue sorts them before printing
' their record ids.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer

Namespace SomeTempClasses
Public Class MetaFieldValues
    Public Class PickerData
        Implements IComparable

        Public Sub New(tableId As TableId, recordId As Integer)
            Me.TableId = tableId
            Me.RecordId = recordId
        End Sub

        Property TableId As TableId

        Property RecordId As Integer


        ''' <summary>
        ''' Orders by TableId, then by RecordId. List.Sort in
        ''' GetItemSelectorValue uses this.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            ' obj must be a PickerData; any other type fails the cast.
            Dim tmp As PickerData = CType(obj, PickerData)

            Dim byTable As Integer = Comparer(Of TableId).Default.Compare(Me.TableId, tmp.TableId)
            If byTable <> 0 Then
                Return byTable
            End If
            Return Me.RecordId.CompareTo(tmp.RecordId)
        End Function
    End Class

    Public Sub New(baseFieldType As BaseFieldType)
        _BaseFieldType = baseFieldType
    End Sub

    Public Property FieldName As String

    Public Property FieldValue As String
        Get
            Return _FieldValue
        End Get
        Set(value As String)
            ' Any assignment counts as set, including Nothing.
            _FieldValue = value
            _IsValueSet = True
        End Set
    End Property

    Public Property Visible As Boolean

    Public Property Mandatory As Boolean

    Public Property Action As ConditionRowActionType

    Public Property PickerDataList As New List(Of PickerData)

    ''' <summary>
    ''' A linear scan drops duplicate table and record pairs; IsValueSet is raised even when the
    ''' pair already exists.
    ''' </summary>
    Public Sub AddPicker(tableId As TableId, recordId As Integer)
        Dim isExists As Boolean = False

        For Each p As PickerData In PickerDataList
            If p.TableId = tableId AndAlso p.RecordId = recordId Then
                isExists = True
                Exit For
            End If
        Next

        If Not isExists Then
            PickerDataList.Add(New PickerData(tableId, recordId))
        End If
        _IsValueSet = True
    End Sub

    Public Sub AddPicker(tableId As TableId, idList As String, spliter As Char)
        ' A null list, or one holding only separators, flags the field for clearing and returns
        ' without touching the list or IsValueSet.
        If idList Is Nothing OrElse idList.Trim(spliter) = String.Empty Then
            Clear()
            Return
        End If

        ' Parts that are not integers or not positive are skipped, for example "3;x;-1;3;7" with
        ' ';' adds 3 and 7 once each.
        For Each recor In idList.Trim(spliter).Split(spliter)
            Dim i As Integer

            If Integer.TryParse(recor, i) Then
                If i > 0 Then
                    AddPicker(tableId, i)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the record ids joined by single spaces, for example entries 7 and 3 give "3 7"; an
    ''' empty list gives "".
    ''' </summary>
    Public Function GetItemSelectorValue() As String
        Dim retVal As String = String.Empty

        ' Sorting reorders PickerDataList itself, and table ids are not printed, so equal record
        ' ids from two tables both appear.
        PickerDataList.Sort()

        For Each p As PickerData In PickerDataList
            retVal = $"{retVal}{p.RecordId.ToString()} "
        Next

        Return retVal.TrimEnd()
    End Function

    Private _IsValueSet As Boolean = False
    Public ReadOnly Property IsValueSet As Boolean
        Get
            Return _IsValueSet
        End Get
    End Property

    Public ReadOnly Property BaseFieldType As BaseFieldType

    Public Property RunWorkflowFlag As Boolean

    Private _FieldValue As String

    Private _Clear As Boolean

    Public ReadOnly Property IsSetToClear As Boolean
        Get
            Return _Clear
        End Get
    End Property

    Public Sub Clear()
        _Clear = True
    End Sub

    Private _Tag As Object

    ''' <summary>
    ''' Tag is left out of Newtonsoft.Json serialization.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore>
    Public Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(value As Object)
            _Tag = value
        End Set
    End Property
End Class
End Namespace
