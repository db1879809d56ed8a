' Base class for sequential workflows that keeps a list of typed field values and offers helpers
' to read, compare and test them. UpdateGartaNiaFields must run before the Get* and
' Is*MetaFieldEmpty helpers see any data. It finds the root activity, keeps only inputs whose
' lower-cased name matches a property declared on it, and converts each value's text to that
' property's type. Reads then go through FindGartaNiaField by case-insensitive name and fall back
' to fixed defaults when a field or value is missing. The Picker helpers compare space-separated
' integer ID lists, and faults are written to the event log before the activity reports Closed.
Imports GartaNia.Fundamentals
Imports System.ComponentModel
Imports System.Reflection
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Serialization
Imports System.Xml.Serialization

Public Class SequentialWorkflowActivity
    Inherits Global.System.Workflow.Activities.SequentialWorkflowActivity

    Private _WorkflowId As Integer
    Private _WorkflowVersionId As Integer
    Private _TableId As Integer
    Private _Tag As Object

    ''' <summary>
    ''' Logs the runtime type name, the exception message and the stack trace as an event log error,
    ''' then returns Closed without calling the base HandleFault.
    ''' </summary>
    Protected Overrides Function HandleFault(ByVal executionContext As ActivityExecutionContext, ByVal exception As System.Exception) As ActivityExecutionStatus
        Dim typeName As String = Me.GetType().FullName

        GartaNia.Functions.EventViewerLog.WriteLog(typeName + " is faulting with exception: " + exception.Message + " StackTrace: " + exception.StackTrace, EventLogEntryType.Error, 0, 0S)

        Return ActivityExecutionStatus.Closed
    End Function

    ''' <summary>
    ''' Recursive walk up Parent. It returns the argument itself once there is no parent, so the
    ''' result is always the root of the activity tree.
    ''' </summary>
    Private Function GetParent(ByVal activity As Activity) As Activity
        If (activity.Parent Is Nothing) Then
            Return activity
        Else
            Return GetParent(activity.Parent)
        End If
    End Function

    ''' <summary>
    ''' Stays Nothing until UpdateGartaNiaFields first runs; after that it is always a list,
    ''' possibly empty.
    ''' </summary>
    Private _GartaNiaFields As List(Of IGartaNiaField)
    ''' <summary>
    ''' Rebuilds the list from scratch on every call. Earlier entries are cleared even when the new
    ''' input is Nothing or the root is not this class, leaving an empty list.
    ''' </summary>
    Public Sub UpdateGartaNiaFields(gartaNiaFields As List(Of IGartaNiaField))
        If _GartaNiaFields Is Nothing Then
            _GartaNiaFields = New List(Of IGartaNiaField)
        End If
        _GartaNiaFields.Clear()

        ' Fields are matched against the root workflow's properties, not this activity's own, so a
        ' nested instance loads the root's field set.
        Dim parent As Activity = GetParent(Me)
        If TypeOf parent Is SequentialWorkflowActivity AndAlso gartaNiaFields IsNot Nothing Then
            Dim parentType As Type = parent.GetType()

            For Each inputField As IGartaNiaField In gartaNiaFields
                ' GetProperty matches names case-sensitively, so only properties whose declared
                ' name is all lower case are found. An input named "Amount" needs a property
                ' declared as "amount".
                Dim field As PropertyInfo = parentType.GetProperty(inputField.FieldName.ToLower())
                ' Inputs with Nothing or empty value text are skipped, so they never enter the
                ' list and later read as missing rather than empty.
                If field IsNot Nothing AndAlso Not (String.IsNullOrEmpty(inputField.FieldValueString)) AndAlso field.Name.ToLower() = inputField.FieldName.ToLower() Then
                    Try
                        ' Dispatch uses the CLR short type name. Nullable and any other property
                        ' types fall through every branch, and the field is left out without
                        ' logging.
                        Dim fieldType = field.PropertyType.Name.ToLower()
                        If fieldType = "string" Then
                            _GartaNiaFields.Add(New GartaNiaField(inputField.FieldName.ToLower(), GetType(System.String).ToString(), inputField.FieldValueString, inputField.AddParentPrefix, inputField.IsBuiltInField))
                        ElseIf fieldType = "int32" Then
                            ' CInt parses the text as a number in the current culture and rounds
                            ' ties to even, so "2.5" gives 2 and "3.5" gives 4. Non-numeric text
                            ' throws and is logged below.
                            _GartaNiaFields.Add(New GartaNiaField(inputField.FieldName.ToLower(), GetType(System.Int32).ToString(), CInt(inputField.FieldValueString), inputField.AddParentPrefix, inputField.IsBuiltInField))
                        ElseIf fieldType = "double" Then
                            _GartaNiaFields.Add(New GartaNiaField(inputField.FieldName.ToLower(), GetType(System.Double).ToString(), CDbl(inputField.FieldValueString), inputField.AddParentPrefix, inputField.IsBuiltInField))
                        ElseIf fieldType = "boolean" Then
                            _GartaNiaFields.Add(New GartaNiaField(inputField.FieldName.ToLower(), GetType(System.Boolean).ToString(), CBool(inputField.FieldValueString), inputField.AddParentPrefix, inputField.IsBuiltInField))
                        ElseIf fieldType = "datetime" Then
                            ' The date text is an OLE Automation number: the whole part counts
                            ' days and the fraction gives the time of day, so "45000.25" is 06:00
                            ' on day 45000.
                            _GartaNiaFields.Add(New GartaNiaField(inputField.FieldName.ToLower(), GetType(System.DateTime).ToString(), DateTime.FromOADate(CDbl(inputField.FieldValueString)), inputField.AddParentPrefix, inputField.IsBuiltInField))
                        End If
                    Catch ex As Exception
                        GartaNia.Functions.EventViewerLog.WriteLog(Me.GetType().FullName + " could not load field " + inputField.FieldName + ": " + ex.Message, EventLogEntryType.Error, 0, 0S)
                    End Try
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Browsable(False) hides WorkflowId, WorkflowVersionId and TableId from the designer's
    ''' property grid.
    ''' </summary>
    <Browsable(False)>
    Public Property WorkflowId() As Integer
        Get
            Return _WorkflowId
        End Get
        Set(ByVal value As Integer)
            _WorkflowId = value
        End Set
    End Property

    <Browsable(False)>
    Public Property WorkflowVersionId() As Integer
        Get
            Return _WorkflowVersionId
        End Get
        Set(ByVal value As Integer)
            _WorkflowVersionId = value
        End Set
    End Property

    <Browsable(False)>
    Public Property TableId() As Integer
        Get
            Return _TableId
        End Get
        Set(ByVal value As Integer)
            _TableId = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the surface object for this workflow. WorkflowSurfaceBase.RegisterActivity forwards
    ''' activities to it when it implements IWorkflowSurface. The attributes keep it out of XML and
    ''' designer serialization.
    ''' </summary>
    <Browsable(False)>
    <XmlIgnore()>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Tag As Object
        Get
            Return _Tag
        End Get
        Set(ByVal value As Object)
            _Tag = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base property so that serializers skip it and so that reading it at design time
    ''' or after Closed yields Guid.Empty instead of calling the base getter.
    ''' </summary>
    <Browsable(False)>
    <XmlIgnore()>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property WorkflowInstanceId As Guid
        Get
            Try
                ' Checks whether this activity is inside of the designer or already closed and if so returns an Empty GUID.
                If (Me.DesignMode OrElse Me.ExecutionStatus = ActivityExecutionStatus.Closed) Then
                    ' Returning Nothing from a Guid property gives Guid.Empty.
                    Return Nothing
                Else
                    Return MyBase.WorkflowInstanceId
                End If
            Catch ex As Exception
                ' Any exception from the base getter is also turned into Guid.Empty, so callers
                ' never see it.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' ReadOnly(True) only locks the name in the property grid. Code can still assign it, and the
    ''' value goes straight to the base Name.
    ''' </summary>
    <[ReadOnly](True)>
    Public Shadows Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Fields as last loaded by UpdateGartaNiaFields; names are stored lower-cased.
    ''' </summary>
    Public ReadOnly Property GartaNiaFields As List(Of IGartaNiaField)
        Get
            Return _GartaNiaFields
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that returns the first entry whose name equals fieldname when both are lowered
    ''' with the current culture. It returns Nothing before UpdateGartaNiaFields has run, or when no
    ''' entry matches.
    ''' </summary>
    Protected Function FindGartaNiaField(fieldname As String) As IGartaNiaField
        If GartaNiaFields Is Nothing Then Return Nothing

        For Each field In GartaNiaFields
            If field.FieldName.ToLower = fieldname.ToLower Then
                Return field
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A missing field and a Nothing value both read as String.Empty, so callers cannot tell them
    ''' apart from a genuinely empty value.
    ''' </summary>
    Protected Function GetString(name As String) As String
        Dim field As IGartaNiaField = Me.FindGartaNiaField(name)

        If field Is Nothing Then
            Return String.Empty
        Else
            If field.FieldValueString Is Nothing Then
                Return String.Empty
            Else
                Return field.FieldValueString
            End If
        End If
    End Function

    ''' <summary>
    ''' 0 stands for a missing field, a field without an integer value, and a real stored zero
    ''' alike.
    ''' </summary>
    Protected Function GetInteger(name As String) As Integer
        Dim field As IGartaNiaField = Me.FindGartaNiaField(name)

        If field Is Nothing Then
            Return 0
        Else
            If Not field.FieldValueInteger.HasValue Then
                Return 0
            Else
                Return field.FieldValueInteger.Value
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns 0 in the same three cases as GetInteger: no field, no double value, or a stored
    ''' zero.
    ''' </summary>
    Protected Function GetDouble(name As String) As Double
        Dim field As IGartaNiaField = Me.FindGartaNiaField(name)

        If field Is Nothing Then
            Return 0
        Else
            If Not field.FieldValueDouble.HasValue Then
                Return 0
            Else
                Return field.FieldValueDouble.Value
            End If
        End If
    End Function

    ''' <summary>
    ''' The fallback FromOADate(3) is a value that IsDateMetaFieldEmpty treats as empty (ToOADate
    ''' &lt;= 3), so a missing date later tests as empty.
    ''' </summary>
    Protected Function GetDate(name As String) As Date
        Dim field As IGartaNiaField = Me.FindGartaNiaField(name)

        If field Is Nothing Then
            Return DateTime.FromOADate(3)
        Else
            If Not field.FieldValueDate.HasValue Then
                Return DateTime.FromOADate(3)
            Else
                Return field.FieldValueDate.Value
            End If
        End If
    End Function

    ''' <summary>
    ''' False covers a missing field, a missing value and a stored False alike.
    ''' </summary>
    Protected Function GetBoolean(name As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(name)

        If field Is Nothing Then
            Return False
        Else
            If Not field.FieldValueBoolean.HasValue Then
                Return False
            Else
                Return field.FieldValueBoolean.Value
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps any failure of Parsing.TryParseInteger to 0, so bad text and "0" give the same result.
    ''' </summary>
    Public Function ConvertToInteger(value As String) As Integer
        Dim ivalue As Integer
        If Parsing.TryParseInteger(value, ivalue) Then
            Return ivalue
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Maps any failure of Parsing.TryParseDouble to 0.
    ''' </summary>
    Public Function ConvertToDouble(value As String) As Double
        Dim dvalue As Double
        If Parsing.TryParseDouble(value, dvalue) Then
            Return dvalue
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Maps any failure of Parsing.TryParseBoolean to False.
    ''' </summary>
    Public Function ConvertToBoolean(value As String) As Boolean
        Dim dvalue As Boolean
        If Parsing.TryParseBoolean(value, dvalue) Then
            Return dvalue
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True only when both texts parse as space-separated integers, right is non-empty, and every
    ''' ID in right occurs in left. For example, left "1 2 3" with right "3 1" gives True, and right
    ''' "3 4" gives False. An empty left fails the parse and gives False.
    ''' </summary>
    Public Function PickerContainAll(left As String, right As String) As Boolean
        Dim listLeft As New List(Of Integer)
        Dim listRight As New List(Of Integer)

        If TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso _
            TryConvertStringToIntegerArray(right, " "c, listRight) AndAlso listRight.Count <> 0 Then
            For Each item In listRight
                If Not listLeft.Contains(item) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when both texts parse and no ID of right occurs in left, so "1 2" against "3" is True.
    ''' An empty or unparsable left gives False, not True.
    ''' </summary>
    Public Function PickerNotContainAny(left As String, right As String) As Boolean
        Dim listLeft As New List(Of Integer)
        Dim listRight As New List(Of Integer)

        If TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso _
            TryConvertStringToIntegerArray(right, " "c, listRight) AndAlso listRight.Count <> 0 Then

            For Each item In listRight
                If listLeft.Contains(item) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts must match first, then containment is checked both ways, so order is ignored and "1
    ''' 2" equals "2 1". Duplicates are not paired off: "1 1 2" and "1 2 2" have equal counts and
    ''' mutual containment, so they give True.
    ''' </summary>
    Public Function PickerEqual(left As String, right As String) As Boolean
        Dim listLeft As New List(Of Integer)
        Dim listRight As New List(Of Integer)

        If TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso _
            TryConvertStringToIntegerArray(right, " "c, listRight) AndAlso listLeft.Count = listRight.Count Then
            If listLeft.Count <> 0 Then
                For Each item In listRight
                    If Not listLeft.Contains(item) Then
                        Return False
                    End If
                Next

                For Each item In listLeft
                    If Not listRight.Contains(item) Then
                        Return False
                    End If
                Next
            End If

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Single-ID membership test. The id must be positive, so 0 or a negative id always gives
    ''' False.
    ''' </summary>
    Public Function PickerContainAll(left As String, id As Integer) As Boolean
        Dim listLeft As New List(Of Integer)

        If TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso id > 0 Then
            If listLeft.Contains(id) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The id must be positive and left must parse. An empty left gives False even though it holds
    ''' no IDs.
    ''' </summary>
    Public Function PickerNotContainAny(left As String, id As Integer) As Boolean
        Dim listLeft As New List(Of Integer)

        If TryConvertStringToIntegerArray(left, " "c, listLeft) AndAlso id > 0 Then
            If listLeft.Contains(id) Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Plain text comparison after trimming spaces, with no parsing: "7 " matches 7, but "07" and
    ''' "7 8" do not.
    ''' </summary>
    Public Function PickerEqual(left As String, id As Integer) As Boolean
        Return left.Trim(" "c) = id.ToString()
    End Function

    ''' <summary>
    ''' A missing field, empty text or text that trims to "0" counts as empty. A list such as "0 0"
    ''' does not.
    ''' </summary>
    Public Function IsPickerMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field Is Nothing OrElse _
            String.IsNullOrEmpty(field.FieldValueString) OrElse _
            field.FieldValueString.Trim() = "0" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Empty means no integer value; a stored 0 counts as present, unlike in
    ''' IsComboBoxMetaFieldEmpty.
    ''' </summary>
    Public Function IsIntegerMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field IsNot Nothing Then
            Return field.FieldValueInteger.HasValue = False
        End If
        Return True
    End Function

    Public Function IsDoubleMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field IsNot Nothing Then
            Return field.FieldValueDouble.HasValue = False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A missing value, or any value of 0 or below, counts as empty, the same rule as
    ''' IsRadioButtonMetaFieldEmpty.
    ''' </summary>
    Public Function IsComboBoxMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field IsNot Nothing AndAlso field.FieldValueInteger.HasValue Then
            Return field.FieldValueInteger.Value <= 0
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pairs with GetDate's fallback: any date whose OA value is 3 or less, that fallback included,
    ''' counts as empty.
    ''' </summary>
    Public Function IsDateMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field IsNot Nothing AndAlso field.FieldValueDate.HasValue Then
            Return field.FieldValueDate.Value.ToOADate() <= 3
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks first for a real property on the runtime type, by exact case-sensitive name. When one
    ''' exists, a Nothing or non-string value counts as empty and the field list is not consulted.
    ''' </summary>
    Public Function IsTextMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim pi As PropertyInfo = Me.GetType().GetProperty(metaFieldName)
        If pi IsNot Nothing Then
            Dim val As Object = pi.GetValue(Me, Nothing)
            If val Is Nothing Then Return True
            If Not TypeOf val Is String Then Return True
            Return String.IsNullOrEmpty(CStr(val))
        Else
            ' The loaded field list is used only when no such property exists.
            Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
            Return field Is Nothing OrElse String.IsNullOrEmpty(field.FieldValueString)
        End If
    End Function

    Public Function IsRadioButtonMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        If field IsNot Nothing AndAlso field.FieldValueInteger.HasValue Then
            Return field.FieldValueInteger.Value <= 0
        End If
        Return True
    End Function

    Public Function IsItemSelectorMetaFieldEmpty(metaFieldName As String) As Boolean
        Dim field As IGartaNiaField = Me.FindGartaNiaField(metaFieldName)
        ' Trims '.' from both ends, so text made only of dots, such as "...", counts as empty, as
        ' does Nothing. Spaces are not trimmed.
        Return field Is Nothing OrElse (field.FieldValueString Is Nothing OrElse field.FieldValueString.Trim("."c) = String.Empty)
    End Function

    ''' <summary>
    ''' Trims the separator from both ends and splits on each single occurrence, so "3 5 7" yields
    ''' 3, 5 and 7. "3  5" yields an empty token that fails TryParse, and the whole call returns
    ''' False. Values are appended as parsing goes, so a failed call can leave a partial list; every
    ''' caller here passes a fresh list.
    ''' </summary>
    Private Function TryConvertStringToIntegerArray(value As String, separator As Char, ByRef list As List(Of Integer)) As Boolean
        If Not String.IsNullOrEmpty(value) Then
            Dim strArray() As String = value.Trim(separator).Split(separator)

            Dim dValue As Integer
            For Each item In strArray
                If Integer.TryParse(item, dValue) Then
                    list.Add(dValue)
                Else
                    Return False
                End If
            Next

            Return True
        Else
            Return False
        End If
    End Function
End Class
