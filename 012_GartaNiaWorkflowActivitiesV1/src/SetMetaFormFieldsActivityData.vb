' Holds a list of meta form fields to set plus a workflow property list. SetFieldsCollection is
' created on first read. WorkflowPropertyList is an auto-property with no default and may be
' Nothing.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1.DesigneClasses
Imports GartaNia.Workflow.Activities
Imports GartaNia.Fundamentals.Enums.Workflow

#Region "SetMetaFormFieldsActivityData"
<Serializable()> _
<DataContract()> _
Public Class SetMetaFormFieldsActivityData
    Inherits ActivityData


    Private _SetMetaFieldList As SetMetaFormFieldList
    <DataMember()> _
    <XmlElement("SetMetaFieldList")> _
    Public Property SetFieldsCollection() As SetMetaFormFieldList
        Get
            If _SetMetaFieldList Is Nothing Then
                _SetMetaFieldList = New SetMetaFormFieldList
            End If
            Return _SetMetaFieldList
        End Get
        Set(ByVal value As SetMetaFormFieldList)
            _SetMetaFieldList = value
        End Set
    End Property

    <DataMember()> _
    Public Property WorkflowPropertyList As WorkflowPropertyList

End Class

#End Region
