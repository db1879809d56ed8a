' Settings for a general send-email activity: the email definition, an AttachDnoLink flag, the
' documents to include, and optional PDF copy settings. GartaNiaEmail and PDFData are created on
' read when missing. WorkflowEmailDocuments has no such fallback and can be Nothing.
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Workflow.ActivitiesV1.DesigneClasses

#Region "SendEmailActivityData"
<Serializable()> _
<DataContract()> _
Public Class SendEmailActivityData
    Inherits ActivityData
    Private _GartaNiaEmail As GartaNiaEmail
    <DataMember()> _
    Public Property GartaNiaEmail() As GartaNiaEmail
        Get
            If _GartaNiaEmail Is Nothing Then
                _GartaNiaEmail = New GartaNiaEmail()
            End If
            Return _GartaNiaEmail
        End Get
        Set(ByVal value As GartaNiaEmail)
            _GartaNiaEmail = value
        End Set
    End Property

    ''' <summary>
    ''' The explicit False matches the Boolean default, so the flag is off both on construction and
    ''' when it is absent from serialized data.
    ''' </summary>
    Private _AttachDnoLink As Boolean = False
    <DataMember()> _
    Public Property AttachDnoLink() As Boolean
        Get
            Return _AttachDnoLink
        End Get
        Set(ByVal value As Boolean)
            _AttachDnoLink = value
        End Set
    End Property

    ''' <summary>
    ''' There is no default instance; a new or deserialized object may return Nothing here, so
    ''' callers must check before iterating.
    ''' </summary>
    Private _WorkflowEmailDocuments As WorkflowEmailDocumentList
    <DataMember()> _
    Public Property WorkflowEmailDocuments() As WorkflowEmailDocumentList
        Get
            Return _WorkflowEmailDocuments
        End Get
        Set(ByVal value As WorkflowEmailDocumentList)
            _WorkflowEmailDocuments = value
        End Set
    End Property

    ''' <summary>
    ''' The document list is also held as a string. No code in this class derives one from the
    ''' other, so whoever sets one must keep the other consistent if both are read.
    ''' </summary>
    Private _WorkflowEmailDocumentsString As String
    <DataMember()> _
    Public Property WorkflowEmailDocumentsString() As String
        Get
            Return _WorkflowEmailDocumentsString
        End Get
        Set(ByVal value As String)
            _WorkflowEmailDocumentsString = value
        End Set
    End Property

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
#End Region
