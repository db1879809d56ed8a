' Settings for emailing a document: the email definition, a GartaniaEmailAttachmentType choosing
' what is sent, and optional PDF copy parameters. GartaNiaEmail and PDFData are created on first
' read, so serializing an instance writes empty objects for them rather than nulls.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Workflow.ActivitiesV1.DesigneClasses

<Serializable()> _
<DataContract()> _
Public Class SendDocumentByEmailActivityData
    Inherits ActivityData

    Private _GartaNiaEmail As GartaNiaEmail
    <DataMember()> _
    Public Property GartaNiaEmail() As GartaNiaEmail
        Get
            ' Reading the property assigns the field, so even the serializer's getter call changes
            ' the object's state.
            If _GartaNiaEmail Is Nothing Then
                _GartaNiaEmail = New GartaNiaEmail()
            End If
            Return _GartaNiaEmail
        End Get
        Set(ByVal value As GartaNiaEmail)
            _GartaNiaEmail = value
        End Set
    End Property

    Private _WhatToSend As GartaniaEmailAttachmentType
    <DataMember()> _
    Public Property WhatToSend() As GartaniaEmailAttachmentType
        Get
            Return _WhatToSend
        End Get

        Set(ByVal value As GartaniaEmailAttachmentType)
            _WhatToSend = value
        End Set
    End Property

    ''' <summary>
    ''' SavePDFCopy and PDFData are independent here; PDFData is created and serialized whatever
    ''' this flag says.
    ''' </summary>
    Private _SavePDFCopy As Boolean
    <DataMember()> _
    Public Property SavePDFCopy() As Boolean
        Get
            Return _SavePDFCopy
        End Get
        Set(ByVal value As Boolean)
            _SavePDFCopy = value
        End Set
    End Property

    Private _PDFData As SaveToPDFParams
    <DataMember()> _
    Public Property PDFData() As SaveToPDFParams
        Get
            If _PDFData Is Nothing Then
                _PDFData = New SaveToPDFParams()
            End If
            Return _PDFData
        End Get
        Set(ByVal value As SaveToPDFParams)
            _PDFData = value
        End Set
    End Property
End Class
