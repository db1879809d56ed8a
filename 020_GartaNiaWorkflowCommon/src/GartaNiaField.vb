' Holds one named field value of a declared type, plus helpers that build and parse activity
' property names. The value lives in one of five typed slots. Each constructor overload fills the
' slot for its argument type, and FiledValue reads back whichever slot the FieldType string names,
' so the slot and FieldType must agree. A fixed marker prefix is added, detected and stripped by
' three shared helpers, which must stay consistent with one another.
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization

''' <summary>
''' Class with name and value of fields that stores
''' values for 'SetCustomField' and 'SearchCustomField' activites.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class GartaNiaField
    Implements IGartaNiaField

    ''' <summary>
    ''' Marker that AddPrefixToActivityProperty prepends. IsSystemActivityProperty and
    ''' CutPrefixFromActivityProperty depend on its exact text and length, so changing it stops
    ''' earlier prefixed names from being recognised.
    ''' </summary>
    Private Const PREFIX_ACTIVITYPROPERTY As String = "ActivityProperty_3DE3A1DD_0E27_4be4_91BF_892B14A13BEF"

    ''' <summary>
    ''' Chains to the four-argument constructor and then fills only the date slot. The other slots
    ''' stay Nothing, and the fieldType string is not checked against the argument type.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal fieldValue As DateTime?, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        Me.New(fieldName, fieldType, addParentPrefix, isBuiltInField)

        _FieldValueDate = fieldValue
    End Sub

    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal fieldValue As Double?, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        Me.New(fieldName, fieldType, addParentPrefix, isBuiltInField)

        _FieldValueDouble = fieldValue
    End Sub

    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal fieldValue As Integer?, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        Me.New(fieldName, fieldType, addParentPrefix, isBuiltInField)

        _FieldValueInteger = fieldValue
    End Sub

    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal fieldValue As String, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        Me.New(fieldName, fieldType, addParentPrefix, isBuiltInField)

        _FieldValueString = fieldValue
    End Sub

    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal fieldValue As Boolean, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        Me.New(fieldName, fieldType, addParentPrefix, isBuiltInField)

        _FieldValueBoolean = fieldValue
    End Sub

    ''' <summary>
    ''' Every typed overload runs this first. It leaves all five value slots Nothing, so a field
    ''' built directly with it yields Nothing from FiledValue until a slot is set.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal fieldType As String, ByVal addParentPrefix As Boolean, ByVal isBuiltInField As Boolean)
        _FieldName = fieldName
        _FieldType = fieldType
        _AddParentPrefix = addParentPrefix
        _IsBuiltInField = isBuiltInField
    End Sub

    ''' <summary>
    ''' DataContractSerializer transfers only members marked DataMember. FiledValue,
    ''' FieldValueToString, AddParentPrefix and IsBuiltInField are therefore not part of that
    ''' contract.
    ''' </summary>
    <DataMember()> _
    Public Property FieldName() As String Implements IGartaNiaField.FieldName
        Get
            Return _FieldName
        End Get
        Set(ByVal value As String)
            _FieldName = value
        End Set
    End Property
    ''' <summary>
    ''' FiledValue compares this with full type names such as "System.Int32", so short forms like
    ''' "Integer" fall to its Case Else.
    ''' </summary>
    <DataMember()> _
    Public Property FieldType() As String Implements IGartaNiaField.FieldType
        Get
            Return _FieldType
        End Get
        Set(ByVal value As String)
            _FieldType = value
        End Set
    End Property
    <DataMember()> _
    Public Property FieldValueDate() As DateTime? Implements IGartaNiaField.FieldValueDate
        Get
            Return _FieldValueDate
        End Get
        Set(ByVal value As DateTime?)
            _FieldValueDate = value
        End Set
    End Property
    <DataMember()> _
    Public Property FieldValueDouble() As Double? Implements IGartaNiaField.FieldValueDouble
        Get
            Return _FieldValueDouble
        End Get
        Set(ByVal value As Double?)
            _FieldValueDouble = value
        End Set
    End Property
    <DataMember()> _
    Public Property FieldValueInteger() As Integer? Implements IGartaNiaField.FieldValueInteger
        Get
            Return _FieldValueInteger
        End Get
        Set(ByVal value As Integer?)
            _FieldValueInteger = value
        End Set
    End Property
    <DataMember()> _
    Public Property FieldValueString() As String Implements IGartaNiaField.FieldValueString
        Get
            Return _FieldValueString
        End Get
        Set(ByVal value As String)
            _FieldValueString = value
        End Set
    End Property
    <DataMember()> _
    Public Property FieldValueBoolean() As Boolean? Implements IGartaNiaField.FieldValueBoolean
        Get
            Return _FieldValueBoolean
        End Get
        Set(ByVal value As Boolean?)
            _FieldValueBoolean = value
        End Set
    End Property

    ''' <summary>
    ''' Matches FieldType against the Type.ToString names "System.Boolean", "System.Int32",
    ''' "System.Double", "System.DateTime" and "System.String". Date and DateTime are the same type,
    ''' so they share one name. For example, a field built with the Double overload but given
    ''' FieldType "System.Int32" returns the empty integer slot, which is Nothing.
    ''' </summary>
    Public ReadOnly Property FiledValue() As Object Implements IGartaNiaField.FiledValue
        Get
            Select Case FieldType
                Case GetType(Boolean).ToString
                    Return FieldValueBoolean
                Case GetType(Integer).ToString
                    Return FieldValueInteger
                Case GetType(Double).ToString
                    Return FieldValueDouble
                Case GetType(Date).ToString, GetType(DateTime).ToString
                    Return FieldValueDate
                Case GetType(String).ToString
                    Return FieldValueString
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public ReadOnly Property FieldValueToString() As String
        Get
            ' Convert.ToString gives an empty string for a Nothing value. It formats numbers and
            ' dates with the current culture, so 1.5 may read "1,5".
            Return Convert.ToString(FiledValue)
        End Get
    End Property

    Public Property AddParentPrefix() As Boolean Implements IGartaNiaField.AddParentPrefix
        Get
            Return _AddParentPrefix
        End Get
        Set(ByVal value As Boolean)
            _AddParentPrefix = value
        End Set
    End Property

    Public Property IsBuiltInField() As Boolean Implements IGartaNiaField.IsBuiltInField
        Get
            Return _IsBuiltInField
        End Get
        Set(ByVal value As Boolean)
            _IsBuiltInField = value
        End Set
    End Property

    ''' <summary>
    ''' The two names are joined with no separator: ("Send", "Subject") gives
    ''' "_Lanvoto_SendSubject".
    ''' </summary>
    Public Shared Function GetActivityCodeMemberFieldName(ByVal activityName As String, ByVal propertyName As String) As String
        Return String.Format("_Lanvoto_{0}{1}", activityName, propertyName)
    End Function

    ''' <summary>
    ''' ("Send", "Subject") gives "Send_Subject". Unlike GetActivityCodeMemberFieldName, this
    ''' inserts an underscore and adds no leading text.
    ''' </summary>
    Public Shared Function GetActivityPropertyName(ByVal activityName As String, ByVal propertyName As String) As String
        Return String.Format("{0}_{1}", activityName, propertyName)
    End Function

    ''' <summary>
    ''' Plain concatenation with no check, so applying it twice stacks the prefix and takes two cuts
    ''' to undo.
    ''' </summary>
    Public Shared Function AddPrefixToActivityProperty(ByVal name As String) As String
        Return PREFIX_ACTIVITYPROPERTY & name
    End Function

    Public Shared Function IsSystemActivityProperty(ByVal name As String) As Boolean
        Return name.StartsWith(PREFIX_ACTIVITYPROPERTY)
    End Function

    ''' <summary>
    ''' Drops as many leading characters as the prefix holds without checking them, so test with
    ''' IsSystemActivityProperty first. A name shorter than the prefix throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function CutPrefixFromActivityProperty(ByVal name As String) As String
        Return name.Substring(PREFIX_ACTIVITYPROPERTY.Length)
    End Function

#Region "Fields"
    Private _FieldName As String
    Private _FieldType As String

    ''' <summary>
    ''' FiledValue ignores every slot except the one named by FieldType.
    ''' </summary>
    Private _FieldValueDate As DateTime?
    Private _FieldValueDouble As Double?
    Private _FieldValueInteger As Integer?
    Private _FieldValueString As String
    Private _FieldValueBoolean As Boolean?

    Private _AddParentPrefix As Boolean
    Private _IsBuiltInField As Boolean
#End Region
End Class
