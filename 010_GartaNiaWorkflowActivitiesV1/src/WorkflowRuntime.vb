' Reads and writes run data on the workflow that is the root of a given activity, using reflection
' on that workflow object. Scalar values come from public fields reached by name through
' ExtractValueFromPath. Tag substitution replaces fixed starter and record tags first. It then
' replaces properties marked with WorkflowTagAttribute, and finally user-defined properties marked
' with WorkflowPropertyAttribute. SQL conversion rewrites alias tags before running that
' substitution. Field data can be reloaded from an XML string into the workflow, or requested
' through a web service.
Option Strict On

Imports GartaNia.Workflow.Common
Imports GartaNia.Workflow.Activities
Imports GartaNia.Workflow.Common.Attributes
Imports GartaNia.CommonClasses

Imports System.Reflection
Imports System.Text.RegularExpressions

<Serializable()> _
Public Class WorkflowRuntime
    ''' <summary>
    ''' Set once by the constructor. Every member resolves CurrentActivity.Workflow again on each
    ''' access, so nothing is cached here.
    ''' </summary>
    Private CurrentActivity As IGartaNiaActivity

    Public Sub New(ByVal activity As IGartaNiaActivity)
        CurrentActivity = activity
    End Sub

#Region " Properties "
    Public ReadOnly Property RecordId() As Integer
        Get
            ' Any failure, such as a missing workflow or a value that cannot convert to Integer,
            ' yields 0.
            Try
                Return CInt(ExtractValueFromPath(CurrentActivity.Workflow, "Lanvoto_recordId"))
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property TableId() As Integer
        Get
            Try
                Return CInt(ExtractValueFromPath(CurrentActivity.Workflow, "Lanvoto_tableId"))
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property WorkflowBasedOnTableId() As Integer
        Get
            ' A Nothing root fails the TypeOf test, so it also gives -1.
            If TypeOf (CurrentActivity.Workflow) Is SequentialWorkflowActivity Then
                Return CurrentActivity.Workflow.TableId
            Else
                Return -1
            End If
        End Get
    End Property
    Public ReadOnly Property WorkFlowStarter() As Integer
        Get
            Try
                ' The concatenation yields "Lanvoto_workflowstarter". Type.GetField matches names
                ' case-sensitively, so the field must be spelled exactly that way.
                Return CInt(ExtractValueFromPath(CurrentActivity.Workflow, "Lanvoto_" & "workflowStarter".ToLower()))
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property WorkFlowStarterName() As String
        Get
            Try
                Return CStr(ExtractValueFromPath(CurrentActivity.Workflow, "Lanvoto_workflowStarterName"))
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property
    Public ReadOnly Property WorkflowVersionId() As Integer
        Get
            ' Unlike the other properties, this one has no Try, so lookup or conversion errors
            ' reach the caller.
            Return CInt(ExtractValueFromPath(CurrentActivity.Workflow, "Lanvoto_workflowVersionId"))
        End Get
    End Property
#End Region

    Public Function ApplyLocalTags(ByVal text As String) As String
        If text Is Nothing Then Return String.Empty

        ' Plain Replace on "[workflowStarter]" leaves "[workflowStarterName]" intact, because that
        ' tag has "Name]" after the shared prefix. With a starter of 42, "[workflowStarter]"
        ' becomes "42".
        text = text.Replace("[workflowStarter]", WorkFlowStarter.ToString())
        text = text.Replace("[workflowStarterName]", WorkFlowStarterName)
        text = text.Replace("[baseObjectIdentifier]", RecordId.ToString())

        ' Replace System Tags
        Dim pis() As PropertyInfo = CurrentActivity.Workflow.GetType().GetProperties()
        For i As Integer = 0 To pis.Length - 1
            Dim pi As PropertyInfo = pis(i)
            If pi.CanRead AndAlso pi.GetCustomAttributes(GetType(WorkflowTagAttribute), True).Length > 0 Then
                Dim propertyTag As String = "[" & pi.Name & "]"
                ' Convert.ToString turns a Nothing value into an empty string, so the Replace
                ' below never runs on Nothing.
                Dim propertyValue As String = Convert.ToString(pi.GetValue(CurrentActivity.Workflow, Nothing))

                Dim regPair As New Regex(WorkflowProperty.GetPattern(propertyTag))
                ' Doubling "$" makes Regex.Replace insert it literally. A value of "$5" is passed
                ' as "$$5" and appears as "$5".
                text = regPair.Replace(text, propertyValue.Replace("$", "$$"))
            End If
        Next

        ' Replace User-defined tags
        For Each workflowProperty As WorkflowProperty In GetWorkflowPropertyList()
            Dim regPair As New Regex(workflowProperty.GetTagPattern())
            text = regPair.Replace(text, workflowProperty.GetTagValue().Replace("$", "$$"))
        Next

        Return text
    End Function

    Public Function GetWorkflowPropertyList() As WorkflowPropertyList
        ' The function name acts as the return variable. One entry is made per property that
        ' carries WorkflowPropertyAttribute, including inherited attributes. Each entry holds the
        ' property's value as a string, or Nothing when the value is Nothing.
        GetWorkflowPropertyList = New WorkflowPropertyList
        Dim pis() As PropertyInfo = CurrentActivity.Workflow.GetType().GetProperties()

        For Each pi As PropertyInfo In pis
            ' read all properties with workflowproperty attribute
            If pi.GetCustomAttributes(GetType(WorkflowPropertyAttribute), True).Length > 0 Then
                Dim propertyValueString As String
                If pi.GetValue(CurrentActivity.Workflow, Nothing) IsNot Nothing Then
                    propertyValueString = pi.GetValue(CurrentActivity.Workflow, Nothing).ToString
                Else
                    propertyValueString = Nothing
                End If

                GetWorkflowPropertyList.Add(New WorkflowProperty(pi.Name, propertyValueString))
            End If
        Next
    End Function

    ''' <summary>
    ''' Follows a dot-separated chain of public fields, for example "a.b" reads field b of field a.
    ''' A missing segment returns a boxed Integer 0 rather than Nothing. A Nothing starting value
    ''' fails at GetType.
    ''' </summary>
    Public Shared Function ExtractValueFromPath(ByVal value As Object, ByVal path As String) As Object
        Dim type As Type = value.GetType()
        For Each member As String In path.Split(CChar("."))
            Dim fi As FieldInfo = type.GetField(member)
            If fi IsNot Nothing Then
                value = fi.GetValue(value)
                ' The next segment is looked up on the field's declared type, not on the runtime
                ' type of the value just read.
                type = fi.FieldType
            Else
                Return 0
            End If
        Next
        Return value
    End Function

    Public Sub SetActivitySystemProperty(ByVal propertyName As String, ByVal value As Object)
        ' The target property name comes from GartaNiaField.GetActivityPropertyName, given this
        ' activity's name and the requested property name. A missing or read-only property is
        ' skipped without error.
        Dim fi As PropertyInfo = CurrentActivity.Workflow.GetType().GetProperty(GartaNiaField.GetActivityPropertyName(CurrentActivity.ActivityName, propertyName))
        If (fi IsNot Nothing) AndAlso fi.CanWrite Then
            fi.SetValue(CurrentActivity.Workflow, value, Nothing)
        End If
    End Sub

    Public Sub ReloadGartaNiaDataOnHost(ByVal fieldsString As String)
        Dim gartaNiaFiledList As GartaNiaDictionary(Of String, String) = GartaNiaDictionary(Of String, String).FromXmlString(fieldsString)
        Dim gartaNiaList As List(Of IGartaNiaField) = ConvertDictinoryToList(gartaNiaFiledList)

        ' Fields are pushed into the workflow only when the root is a SequentialWorkflowActivity.
        If TypeOf (CurrentActivity.Workflow) Is SequentialWorkflowActivity Then
            If gartaNiaList IsNot Nothing Then
                CurrentActivity.Workflow.UpdateGartaNiaFields(gartaNiaList.ToList())
            End If
        End If
    End Sub
    Public Function ReloadGartaNiaDataOnServer(ByRef gartaNiaFiledList As String) As Boolean
        ' The field list string is passed ByRef, so the service call can replace the caller's
        ' string.
        Return WebService.[Shared].ReloadGartaNiaData(CurrentActivity.Workflow.WorkflowInstanceId.ToString(), WorkflowVersionId, RecordId, TableId, gartaNiaFiledList)
    End Function

    Public Overridable Sub SetWorkflowProperty(ByVal workflowProperty As WorkflowProperty)
        ' The lookup uses the lower-cased name, and GetProperty is case-sensitive. Only properties
        ' declared in lower case are set; any other name is silently skipped.
        Dim wp As PropertyInfo = CurrentActivity.Workflow.GetType().GetProperty(workflowProperty.PropertyName.ToLower())

        If wp IsNot Nothing Then
            wp.SetValue(CurrentActivity.Workflow, workflowProperty.PropertyValue, Nothing)
        End If
    End Sub
    Public Overridable Sub SetWorkflowProperty(ByVal workflowPropertyList As WorkflowPropertyList)
        If workflowPropertyList Is Nothing Then Exit Sub

        For Each workflowProperty As WorkflowProperty In workflowPropertyList
            SetWorkflowProperty(workflowProperty)
        Next
    End Sub

    Public Function ConvertTaggedSqlToSqlString(ByVal sqlString As String) As String
        If sqlString Is Nothing Then Return String.Empty

        For Each workflowProperty As WorkflowProperty In GetWorkflowPropertyList()
            ' Aliases are rewritten before ApplyLocalTags runs. Otherwise a tag after AS would be
            ' replaced by its value. For example, "as  [x]" in any letter case becomes "As "
            ' followed by that property's SQL column name.
            Dim regPair As New Regex("(a|A)(s|S)\s*" & workflowProperty.GetTagPattern())
            sqlString = regPair.Replace(sqlString, "As " & workflowProperty.GetSQLColumnName())
        Next

        Return ApplyLocalTags(sqlString)
    End Function

#Region " Private Methods "
    Private Function ConvertDictinoryToList(ByVal gartaNiaFieldsDictionary As GartaNiaDictionary(Of String, String)) As List(Of IGartaNiaField)
        Dim gartaNiaFieldsList As New List(Of IGartaNiaField)

        For Each gartaNiaField As KeyValuePair(Of String, String) In gartaNiaFieldsDictionary
            ' A Nothing value becomes an empty string. Both flags are False for every field built
            ' here.
            If gartaNiaField.Value Is Nothing Then
                Dim d As New GartaNiaField(gartaNiaField.Key, GetFieldType(gartaNiaField.Key), String.Empty, False, False)

                gartaNiaFieldsList.Add(d)
            Else
                Dim d As New GartaNiaField(gartaNiaField.Key, GetFieldType(gartaNiaField.Key), gartaNiaField.Value, False, False)
                gartaNiaFieldsList.Add(d)
            End If
        Next

        Return gartaNiaFieldsList
    End Function

    Private Function GetFieldType(ByVal fieldName As String) As String
        ' The lower-cased name is searched without ignoring case. The result is the lower-cased
        ' type name, such as "int32" for an Integer property, or an empty string when no property
        ' matches.
        Dim pd As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(CurrentActivity.Workflow.GetType()).Find(fieldName.ToLower(), False)
        If pd Is Nothing Then
            Return String.Empty
        Else
            Return pd.PropertyType.Name.ToLower()
        End If
    End Function
#End Region
End Class
