' Holds a remerge-document activity's publisher and its RemergeDocumentActionType choice.
' DocumentPublisher is created on read when missing, so it is never Nothing when read, even after
' Nothing is assigned or deserialized.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums

Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common


#Region "RemergeDocumentActivityData"
<Serializable()> _
<DataContract()> _
Public Class RemergeDocumentActivityData
    Inherits ActivityData

    Private _DocumentPublisher As PublisherInformation
    <DataMember()> _
    Public Property DocumentPublisher() As PublisherInformation
        Get
            If _DocumentPublisher Is Nothing Then
                _DocumentPublisher = New PublisherInformation()
            End If
            Return _DocumentPublisher
        End Get
        Set(ByVal value As PublisherInformation)
            _DocumentPublisher = value
        End Set
    End Property

    ''' <summary>
    ''' The enum field holds the value 0 when it is neither set nor present in the serialized data.
    ''' </summary>
    Private _DocumentAction As RemergeDocumentActionType
    <DataMember()> _
    Public Property DocumentAction() As RemergeDocumentActionType
        Get
            Return _DocumentAction
        End Get
        Set(ByVal value As RemergeDocumentActionType)
            _DocumentAction = value
        End Set
    End Property
End Class
#End Region
