' Holds a single publisher setting for a publish-document activity. The getter creates an empty
' PublisherInformation when the field is Nothing, so callers and the serializer never get Nothing
' from it.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums

Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common


#Region "PublishDocumentActivityData"
<Serializable()> _
<DataContract()> _
Public Class PublishDocumentActivityData
    Inherits ActivityData

    Private _DocumentPublisher As PublisherInformation
    <DataMember()> _
    Public Property DocumentPublisher() As PublisherInformation
        Get
            ' This also replaces a Nothing that was assigned through the setter.
            If _DocumentPublisher Is Nothing Then
                _DocumentPublisher = New PublisherInformation()
            End If

            Return _DocumentPublisher
        End Get
        Set(ByVal value As PublisherInformation)
            _DocumentPublisher = value
        End Set
    End Property
End Class


#End Region
